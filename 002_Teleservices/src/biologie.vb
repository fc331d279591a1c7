' Turns laboratory result messages into rows of the biology exam tables through DAO. A segment is
' a text line whose first three characters give its type, with '|'-separated fields starting at
' the fifth character. BioStockerSegmentHPRIM saves raw segments against a history record.
' BioIntegerDansIxraNix later reads that record's RES segments and parses each with
' BioAnalyserSegment. It writes one bioexamen row plus result lines, resolving the laboratory
' through BioRecupererIdentLabo. The queries filtering on an id of 0 open a table only to call
' AddNew on it.
Option Compare Text
Option Strict Off
Option Explicit On

Imports DAO
Public Module biologie
    ''' <summary>
    ''' champs is 1-based: champs(0) stays empty and nbChamps is the index of the last field.
    ''' </summary>
    Public Structure Segment
        Dim nbChamps As Short
        Dim [Type] As String
        Dim champs() As String
    End Structure
    Public Function BioAnalyserSegment(ByVal p As String) As Segment
        On Error Resume Next

        Dim t As Segment
        Dim res As String
        Dim pos As Short
        Dim dp As Short = 0
        Dim i As Short

        ' Mid(p, 5) skips the type and the separator after it. E.g. 'RES|Glucose|||5.2|g/L' gives
        ' champs 1 to 5 as 'Glucose', '', '', '5.2', 'g/L' and nbChamps 5. Empty fields inside the
        ' line are kept, but text ending in '|' adds no empty last field.
        res = Mid(p, 5)
        t.Type = UCase(Left(p, 3))
        t.nbChamps = 0
        ReDim t.champs(0)

        Do
            pos = InStr(res, "|")
            If pos Then
                dp += 1
                ReDim Preserve t.champs(dp)
                t.champs(dp) = Left(res, pos - 1)
                res = Mid(res, pos + 1)
            ElseIf Len(res) > 0 Then
                dp += 1
                ReDim Preserve t.champs(dp)
                t.champs(dp) = res
            End If
        Loop While pos > 0

        t.nbChamps = dp
        For i = 1 To t.nbChamps
        Next
        BioAnalyserSegment = t
    End Function
    Public Sub BioStockerSegmentHPRIM(ByVal d As Database, ByVal histo As Integer, ByVal seg As Object)
        Dim rs As Recordset

        rs = d.OpenRecordset("select * from segmentsHPRIM where ident = 0")
        rs.AddNew()
        rs.Fields("identHistorique").Value = histo
        rs.Fields("typesegment").Value = UCase(Left(seg, 3))
        ' Only the first 255 characters are stored, so fields past that point are lost to the
        ' later parse.
        rs.Fields("segment").Value = Left(seg, 255)
        rs.Update()
        rs.Close()
    End Sub
    Public Function BioRecupererIdentLabo(ByVal bdfm As Database, ByVal labo As String) As Integer
        Dim t As Integer
        Dim rs As Recordset

        ' Single quotes are doubled so the name can sit inside the SQL literal. An unknown
        ' laboratory is inserted with today's date, and its id_labo is read while the new row is
        ' still being edited, before Update.
        rs = bdfm.OpenRecordset("select * from BioLabo where nom_labo = '" & Replace(labo, "'", "''") & "'")
        If rs.EOF Then
            rs.AddNew()
            rs.Fields("nom_labo").Value = labo
            rs.Fields("creation_labo").Value = Today()
            t = rs.Fields("id_labo").Value
            rs.Update()
        Else
            t = rs.Fields("id_labo").Value
        End If
        rs.Close()
        rs = Nothing

        BioRecupererIdentLabo = t
    End Function
    ''' <summary>
    ''' Returns False when the history row or its RES segments are missing. It also returns False
    ''' after any error, which jumps to l0 and is logged there.
    ''' </summary>
    Public Function BioIntegerDansIxraNix(ByRef bkermed As Database, ByRef bfm As Database, ByVal code_histo As Integer, ByVal code_corresp As Integer, ByVal prescripteur As String) As Boolean
        On Error GoTo l0

        Dim rshisto As Recordset
        Dim rseg As Recordset
        Dim rsex As Recordset
        Dim rsligexam As Recordset
        Dim seg As Segment
        Dim labo As String

        rshisto = bkermed.OpenRecordset("select * from historique where numero = " & code_histo)
        If rshisto.EOF Then
            BioIntegerDansIxraNix = False
            rshisto.Close()
            rshisto = Nothing
            Exit Function
        End If
        rseg = bkermed.OpenRecordset("select * from segmentshprim where identHistorique = " & code_histo & " and typesegment = 'RES'")
        If rseg.EOF Then
            BioIntegerDansIxraNix = False
            rshisto.Close()
            rshisto = Nothing
            rseg.Close()
            rseg = Nothing
            Exit Function
        End If

        rsex = bfm.OpenRecordset("select * from bioexamen where id_ex = 0")
        rsligexam = bfm.OpenRecordset("select * from bioligneexamen where id_lign_ex = 0")

        rsex.AddNew()
        rsex.Fields("id_patient").Value = rshisto.Fields("patient").Value
        labo = Trim(rshisto.Fields("emetteur").Value)
        ' An empty sender still gets a laboratory, under a placeholder name, so the lookup always
        ' has a name to search.
        If Len(labo) = 0 Then
            labo = "[Non défini]"
        End If
        rsex.Fields("id_labo").Value = BioRecupererIdentLabo(bfm, labo)
        rsex.Fields("libelle_ex").Value = "Résultat d'examen reçu le " & Today()
        rsex.Fields("date_presc").Value = Today()
        rsex.Fields("date_result").Value = Today()
        rsex.Fields("commentaire").Value = ""

        Do While Not rseg.EOF
            seg = BioAnalyserSegment(rseg.Fields("segment").Value)

            ' Fields 1, 4, 5, 6 and 7 hold label, value, unit, minimum and maximum. A value over
            ' 50 characters is cut to 50, with the full text kept in the comment. A segment with
            ' 13 or more fields also carries a second result in fields 10 to 13, written as
            ' another line under the same label. So 5 to 12 fields give one line and 13 or more
            ' give two.
            If seg.nbChamps >= 5 Then
                rsligexam.AddNew()
                ' The exam row is still in AddNew, so its id_ex is read before that row is saved.
                ' Each line is saved at once, but the exam row is saved only by the Update after
                ' the loop.
                rsligexam.Fields("id_exam").Value = rsex.Fields("id_ex").Value
                rsligexam.Fields("presc_lign_ex").Value = Today()
                rsligexam.Fields("result_lign_ex").Value = Today()
                rsligexam.Fields("libelle_lign_ex").Value = seg.champs(1)
                If Len(seg.champs(4)) > 50 Then
                    rsligexam.Fields("valeur_lign_ex").Value = Mid(seg.champs(4), 1, 50)
                    rsligexam.Fields("comment_lign_ex").Value = seg.champs(4)
                Else
                    rsligexam.Fields("valeur_lign_ex").Value = seg.champs(4)
                End If
                rsligexam.Fields("unite_lign_ex").Value = seg.champs(5)
                If seg.nbChamps >= 6 Then
                    rsligexam.Fields("min_lign_ex").Value = seg.champs(6)
                End If
                If seg.nbChamps >= 7 Then
                    rsligexam.Fields("max_lign_ex").Value = seg.champs(7)
                End If
                rsligexam.Update()
            End If
            If seg.nbChamps >= 13 Then
                rsligexam.AddNew()
                rsligexam.Fields("id_exam").Value = rsex.Fields("id_ex").Value
                rsligexam.Fields("presc_lign_ex").Value = Today()
                rsligexam.Fields("result_lign_ex").Value = Today()
                rsligexam.Fields("libelle_lign_ex").Value = seg.champs(1)
                If Len(seg.champs(10)) > 50 Then
                    rsligexam.Fields("valeur_lign_ex").Value = Mid(seg.champs(10), 1, 50)
                    rsligexam.Fields("comment_lign_ex").Value = seg.champs(10)
                Else
                    rsligexam.Fields("valeur_lign_ex").Value = seg.champs(10)
                End If
                rsligexam.Fields("unite_lign_ex").Value = seg.champs(11)
                If seg.nbChamps >= 12 Then
                    rsligexam.Fields("min_lign_ex").Value = seg.champs(12)
                End If
                If seg.nbChamps >= 13 Then
                    rsligexam.Fields("max_lign_ex").Value = seg.champs(13)
                End If
                rsligexam.Update()
            End If
            rseg.MoveNext()
        Loop

        rsex.Update()

        rshisto.Close()
        rshisto = Nothing
        rseg.Close()
        rseg = Nothing
        rsex.Close()
        rsex = Nothing
        rsligexam.Close()
        rsligexam = Nothing

        BioIntegerDansIxraNix = True
        Exit Function
l0:
        Dim er As Object = "ERREUR " & Err.Number & " (" & ErrorToString() & ") pendant l'intégration dans l'écran Biologie"
        OutilsCommunication.Log(er)
        ' Recordsets not yet opened when the error occurred are still Nothing and are skipped.
        If rsligexam IsNot Nothing Then rsligexam.Close()
        If rsex IsNot Nothing Then rsex.Close()
        If rseg IsNot Nothing Then rseg.Close()
        If rshisto IsNot Nothing Then rshisto.Close()
    End Function
End Module
