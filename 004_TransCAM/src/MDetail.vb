' Provides checks on service codes: membership in a fixed list, existence of a numeric code in the
' tnb table, and a pass over an array of codes that flags any code missing from tnb or listed as
' incompatible by another. Option Compare Text makes the string equality tests and comparisons
' case-insensitive. The public Short variables hold shared state for other modules.
Option Compare Text

Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Module MDetail

    Public tableau() As tableaupresta

    Public detligec, detpremlig, nbprvis As Short
    Public indc, indaffdetail As Short

    ''' <summary>
    ''' Returns -1 (VB True as a Short) when the code is in the fixed list and 0 otherwise; because
    ''' of Option Compare Text, lower-case input such as "cs" also matches.
    ''' </summary>
    Function prestationrmo(ByRef rpresta As Object) As Short
        If rpresta = "C" Or rpresta = "CS" Or rpresta = "CSC" Or rpresta = "CNP" Or rpresta = "K" Or rpresta = "KA" Or rpresta = "KC" Or rpresta = "KE" Or rpresta = "SCM" Or rpresta = "VA" Or rpresta = "V" Or rpresta = "VS" Or rpresta = "VNP" Or rpresta = "Z" Or rpresta = "ZN" Then
            prestationrmo = -1
        Else
            prestationrmo = 0
        End If
    End Function

    '****************************************************************************************
    Function controleexistetnb(ByRef presta As Object) As Boolean

        Dim requete As String
        Dim rs As DAO.Recordset

        controleexistetnb = True

        ' A non-numeric value returns False before any query is built, so only numeric text is
        ' placed into the SQL at the next step.
        If Not IsNumeric(Trim(CStr(presta))) Then
            controleexistetnb = False
            Exit Function
        End If

        requete = "select * from tnb where code=" + Trim(CStr(presta)) + " order by code"
        rs = base_tnbio.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)

        ' EOF and BOF both true means the snapshot is empty, so the code does not exist in tnb.
        If ((rs.EOF) And (rs.BOF)) Then
            controleexistetnb = False
        End If
        rs.Close()
    End Function

    ''' <summary>
    ''' Returns True when at least one element of the array was flagged, and sets the
    ''' incompatibilite flag on each element concerned.
    ''' </summary>
    Function EstCeIncompatible(ByRef l_Tab() As tableaupresta, ByRef Based As DAO.Database) As Boolean

        Dim l_InCodes As String
        Dim l_CodeOuverture, l_LaValeur, i As Object
        Dim l_Bool As Boolean
        Dim l_tnb, j As Integer
        Dim l_max As Short
        Dim l_RsTnb As DAO.Recordset


        l_Bool = False
        ' Element 0 holds the count of codes, not a code, so elements 1 to count are scanned. For
        ' example, code "2" in element 0 means elements 1 and 2 are read.
        l_max = CShort(l_Tab(0).code)
        For i = 1 To l_max
            l_tnb = CInt(Val(l_Tab(i).code))
            l_RsTnb = Based.OpenRecordset("select code, codesincompatibles from tnb where tnb.code =" & Trim(CStr(l_tnb)) & ";")
            ' A code with no tnb row is flagged the same way as an incompatible one.
            If l_RsTnb.EOF Then
                l_Bool = True
                l_Tab(i).incompatibilite = True
            Else
                If IsDBNull(l_RsTnb.Fields("codesincompatibles").Value) Then
                    l_InCodes = ""
                Else
                    l_InCodes = l_RsTnb.Fields("codesincompatibles").Value
                    For j = 1 To l_max
                        ' Each code in the array is padded to four digits and searched for inside
                        ' the codesincompatibles text. For example, codes "12" and "345" become
                        ' "0012" and "0345", and a list containing "0345" flags the element being
                        ' checked.
                        l_LaValeur = VB6.Format(Val(l_Tab(j).code), "0000")
                        l_CodeOuverture = InStr(1, l_InCodes, l_LaValeur, CompareMethod.Text)
                        If l_CodeOuverture <> 0 Then
                            l_Bool = True
                            l_Tab(i).incompatibilite = True

                        End If
                    Next
                End If
            End If
            l_RsTnb.Close()
        Next
        Return l_Bool
    End Function

    Public Structure tableaupresta
        Dim code As String
        Dim incompatibilite As Boolean
    End Structure

End Module
