Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
Public Module MDetail
	''' <summary>
	''' One service code to check, with a flag set when the code is unknown or its incompatible list
	''' holds a code of the sheet.
	''' </summary>
	Structure tableaupresta
		Dim code As String
		Dim incompatibilite As Boolean
	End Structure
	Public tableau(200) As tableaupresta
    Public detligec, detpremlig, nbprvis As Short
    Public indaffdetail As Short
	
	''' <summary>
	''' Returns -1 (True as a Short) for the listed codes and 0 for any other.
	''' </summary>
	Public Function prestationrmo(ByRef rpresta As Object) As Short
		
		If rpresta = "C" Or rpresta = "CS" Or rpresta = "CSC" Or rpresta = "CNP" Or rpresta = "K" Or rpresta = "KA" Or rpresta = "KC" Or rpresta = "KE" Or rpresta = "SCM" Or rpresta = "VA" Or rpresta = "V" Or rpresta = "VS" Or rpresta = "VNP" Or rpresta = "Z" Or rpresta = "ZN" Then
			prestationrmo = - 1
		Else
			prestationrmo = 0
		End If
		
	End Function
	
	Public Function controleexistetnb(ByRef presta As Object) As Boolean
        Dim rstnb As DAO.Recordset
        Dim requete As String
        controleexistetnb = True
        ' Only the leading numeric part of presta is used: " 12AB" becomes 12, and text with no
        ' leading digits becomes 0.
        requete = "select * from tnb where code=" & Trim(Str(Val(Trim(presta)))) & " order by code"
        rstnb = base_tnbio.OpenRecordset(requete, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If (rstnb.EOF And rstnb.BOF) Then
            controleexistetnb = False
            rstnb.Close()
            Exit Function
        End If
        rstnb.Close()
    End Function

    ''' <summary>
    ''' l_Tab(0).code holds the number of entries, which run from 1. An unknown code flags its
    ''' entry. Otherwise the entry's incompatible list is searched for every entry's code, formatted
    ''' to four digits (12 becomes "0012"). The flag goes on the entry whose list holds the code.
    ''' </summary>
    Public Function EstCeIncompatible(ByRef l_Tab() As tableaupresta, ByRef Based As DAO.Database) As Boolean
        Dim l_lerecordset As DAO.Recordset
        Dim l_x As Short, l_y As Integer, I As Object, l_Z As Object, l_Codeactuel As Integer
        Dim Codesincompatible As String

        EstCeIncompatible = False
        l_x = l_Tab(0).code
        For I = 1 To l_x
            l_Codeactuel = Val(l_Tab(I).code)
            l_lerecordset = Based.OpenRecordset("select code, codesincompatibles from tnb where tnb.code =" & Trim(l_Codeactuel) & ";")
            If l_lerecordset.EOF Then EstCeIncompatible = True : l_Tab(I).incompatibilite = True : GoTo Erreur
            ' A null list means this entry clashes with nothing.
            If IsDBNull(l_lerecordset.Fields("codesincompatibles").Value) Then
                Codesincompatible = ""
                GoTo Erreur
            Else
                Codesincompatible = l_lerecordset.Fields("codesincompatibles").Value
            End If
            For l_y = 1 To l_x
                l_Z = VB6.Format(Val(l_Tab(l_y).code), "0000")
                If InStr(1, Codesincompatible, CStr(l_Z)) <> 0 Then EstCeIncompatible = True : l_Tab(I).incompatibilite = True
            Next l_y
Erreur:
            l_lerecordset.Close()
        Next I
        Exit Function
    End Function

End Module
