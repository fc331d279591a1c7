' Draws the rows of a billing form onto a page during a PrintDocument print-page event, with fixed
' fields placed by keys "t2" to "t9" and row columns by keys "c0", "c1", "cd", "c7" and others.
' Every position comes from printer_X and printer_Y, which read an "x,y" pair from section wsverso
' of fisisoinini and scale it by rapportimpression. imprimeruneligne_fse_new sums one entry's acts
' into amounts and a designation, sets the shared impald flag, then calls the column routines.
' impald must be set before the printer_Y calls for a row, because it shifts every Y by ecart_ald.
Option Compare Text
Imports VB = Microsoft.VisualBasic
Imports Microsoft.VisualBasic.Compatibility
Imports System.Drawing.Printing


Partial Module modimp
   

   ''' <summary>
   ''' Clears impald before drawing the name, so the header sits at its configured height with no
   ''' ecart_ald offset.
   ''' </summary>
   Public Sub imprimer_entete_fse_new(ByVal e As System.Drawing.Printing.PrintPageEventArgs)

      impald = 0
      Call imprimer_nom_new(impfds.nomimpfds, e)

   End Sub

   ''' <summary>
   ''' Draws nothing for blank text. The line index is 0 because this field has one fixed position.
   ''' </summary>
   Public Sub imprimer_nom_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t2", 0), printer_Y("t2", 0))
   End Sub

   ''' <summary>
   ''' Builds one printed row from entry lignepresta of Strfse.saisiefse and draws it at row
   ''' ligneimp. Text comparisons here, including the Select Case on act codes, ignore case under
   ''' Option Compare Text.
   ''' </summary>
   Public Sub imprimeruneligne_fse_new(ByVal lignepresta As Integer, ByVal ligneimp As Integer, ByVal fsedre As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      Dim ent As Short
      Dim mtid, mtik, mtdu, nbik As Double
      Dim desig As String = ""
      Dim presta As Object
      Dim rs As DAO.Recordset
      Dim mtpercu As Double
      Dim detail, appareil As String
      Dim k As Short

      ' An entry whose first act index is 0 has no acts, so no row is drawn and radia_ion is left
      ' unchanged.
      If Strfse.saisiefse(lignepresta).prestfac(0) = 0 Then Exit Sub

      ' radia_ion accumulates across rows. With appliances A then B it becomes "A/B". An entry
      ' with no matching appliance still adds the "/" if radia_ion already holds text.
      If radia_ion <> "" Then radia_ion = radia_ion & "/"
      ' Str puts a leading space before a positive number, and Trim removes it before the id goes
      ' into the query.
      donnpatient.sqlstr = "select * from appareils where ident=" & Trim(Str(Strfse.saisiefse(lignepresta).appasaisi)) & ""
      rs = accesbd32.bdd.OpenRecordset(donnpatient.sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
      If rs.EOF And rs.BOF Then
         appareil = ""
      Else
         rs.MoveFirst()
         appareil = accesbd32.videsinull(rs.Fields("identification"))
      End If
      rs.Close()
      rs = Nothing
      radia_ion = radia_ion & appareil

      detail = ""
      ' Act indexes are read in order until the first 0, with at most 202 of them.
      For k = 0 To 201
         If Strfse.saisiefse(lignepresta).prestfac(k) = 0 Then Exit For
         If Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).actedetail <> "" Then
            If detail <> "" Then detail = detail & "+"
            detail = detail & Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).actedetail
         End If
         If Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).detaildent <> "" Then
            If detail <> "" Then detail = detail & "+"
            detail = detail & Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).detaildent
         End If
         ' Every act adds to mtdu. IK-type acts also go to mtik and ID/IF-type acts to mtid. All
         ' other acts go to mtpercu and to the designation.
         presta = Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).presta_Renamed
         mtdu = mtdu + Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).montantpaye
         Select Case presta
            Case "IK", "IKM", "IKS"
               mtik = mtik + Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).montantpaye
               ' The kilometre count is quantity times coefficient/diviseur, rounded by
               ' donfds.arrondi1. For example, quantity 2 with coefficient 10 and diviseur 1 adds
               ' 20.
               nbik = nbik + Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite * donfds.arrondi1(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient / Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).diviseur)
            Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
               mtid = mtid + Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).montantpaye
            Case Else
               mtpercu = mtpercu + Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).montantpaye
               If desig <> "" Then desig = desig & "+"
               ' Quantity and coefficient are omitted when they equal 1. Whole values print with
               ' no decimals, checked by comparing them with their CShort conversion. Two acts AB
               ' (quantity 1, coefficient 3) and CD (quantity 2, coefficient 1) give "AB3+2CD".
               If Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite <> 1 Then
                  ent = CShort(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite)
                  If ent = Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite Then
                     desig = desig & VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite, "##0")
                  Else
                     desig = desig & VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).quantite, "##0.0")
                  End If
               End If
               desig = desig & presta
               If Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient <> 1 Then
                  ent = CShort(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient)
                  If ent = Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient Then
                     desig = desig & VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient, "##0")
                  Else
                     desig = desig & VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).coefficient, "##0.0")
                  End If
               End If
               ' A diviseur other than 1 is appended after a slash, with no decimals.
               If Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).diviseur <> 1 Then desig = desig & "/" & VB6.Format(Strfse.facfse.prest(Strfse.saisiefse(lignepresta).prestfac(k)).diviseur, "0")
         End Select
      Next k

      ' Any aldfse value other than "N" makes impald nonzero, so every printer_Y call after this
      ' point adds ecart_ald until impald is reset.
      If Strfse.facfse.ident.aldfse = "N" Then
         impald = 0
      Else
         impald = -1
      End If

      Call imprimer_datesaisie_new(Strfse.saisiefse(lignepresta).datesaisie, CShort(Val(ligneimp)), e)
      ' When fsedre is "2", the cd column holding the act details is left blank.
      If fsedre <> "2" Then
         Call imprimer_detail_new(detail, CShort(Val(ligneimp)), e)
      End If
      Call imprimer_designation_new(desig, CShort(Val(ligneimp)), e)
      ' Amount columns are drawn only when nonzero, with two decimals. The kilometre count is
      ' passed on even when it is 0.
      If mtpercu <> 0 Then
         Call imprimer_montantpercu_new(VB6.Format(mtpercu, "##0.00"), CShort(Val(ligneimp)), e)
      End If
      If mtid <> 0 Then
         Call imprimer_montantid_new(VB6.Format(mtid, "##0.00"), CShort(Val(ligneimp)), e)
      End If
      Call imprimer_nbik_new(Str(nbik), CShort(Val(ligneimp)), e)
      If mtik <> 0 Then
         Call imprimer_montantik_new(VB6.Format(mtik, "##0.00"), CShort(Val(ligneimp)), e)
      End If
      If mtdu <> 0 Then
         Call imprimer_montantdu_new(VB6.Format(mtdu, "##0.00"), CShort(Val(ligneimp)), e)
      End If
   End Sub

   ''' <summary>
   ''' When the "apercu" entry of section "impressions" in tcecini equals 1, this field is not
   ''' drawn.
   ''' </summary>
   Public Sub imprimer_prenom_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t3", 0), printer_Y("t3", 0))
   End Sub


   Public Sub imprimer_atdatefin_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t6", 0), printer_Y("t6", 0))
   End Sub


   Public Sub imprimer_atnbjours_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t5", 0), printer_Y("t5", 0))
   End Sub


   Public Sub imprimer_radia_ion_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t4", 0), printer_Y("t4", 0))
   End Sub

   ''' <summary>
   ''' A 9-character identifier is drawn with a space after each character, so "123456789" becomes
   ''' "1 2 3 4 5 6 7 8 9 ". Any other length is drawn as given.
   ''' </summary>
   Public Sub imprimer_idprescripteur_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If Len(textimp) <> 9 Then
         If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
         e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t9", 0), printer_Y("t9", 0))
         Exit Sub
      End If
      Dim presc As String = ""
      Dim i As Short = 1
      While i <= 9
         presc = presc & Mid(textimp, i, 1) & " "
         i += 1
      End While
      If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Exit Sub
      e.Graphics.DrawString(presc, wfont, wpen.Brush, printer_X("t9", 0), printer_Y("t9", 0))
   End Sub


   ''' <summary>
   ''' Unlike the first-name and prescriber-id fields, this field and the date below skip the
   ''' "apercu" check.
   ''' </summary>
   Public Sub imprimer_nomprescrip_new(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t8", 0), printer_Y("t8", 0))
   End Sub

   Public Sub imprimer_datpres(ByRef textimp As String, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("t7", 0), printer_Y("t7", 0))
   End Sub

   ''' <summary>
   ''' A value that parses as a date is printed as eight digits, day, month, then year, with no
   ''' separators. Other text is printed unchanged.
   ''' </summary>
   Public Sub imprimer_datesaisie_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      If Not IsDate(textimp) Then
         e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c0", limpa), printer_Y("c0", limpa))
      Else
         e.Graphics.DrawString(Format(CDate(textimp), "ddMMyyyy"), wfont, wpen.Brush, printer_X("c0", limpa), printer_Y("c0", limpa))
      End If
   End Sub

   Public Sub imprimer_detail_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("cd", limpa), printer_Y("cd", limpa))
   End Sub

   Public Sub imprimer_designation_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) = "" Then Exit Sub
      e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c1", limpa), printer_Y("c1", limpa))
   End Sub

   ''' <summary>
   ''' Unlike the other columns, this one can be turned off. If the X part of key "c7" reads as
   ''' 99999, nothing is drawn.
   ''' </summary>
   Public Sub imprimer_montantdu_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      If Trim(textimp) <> "" Then
         Dim result3, wpos As Integer
         Dim w As String
         w = Space(255)
         ' Only the buffer's final character is dropped before splitting at the first comma. Val
         ' reads just the leading number, so trailing padding does not matter.
         result3 = GetPrivateProfileString(wsverso, "c7", "0,0 ", w, 250, fisisoinini)
         w = Left(w, Len(w) - 1)
         wpos = InStr(w, ",", CompareMethod.Text)
         If Val(Left(w, wpos - 1)) <> 99999 Then e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("c7", limpa), printer_Y("c7", limpa))
      End If
   End Sub

   ''' <summary>
   ''' The total line is the "totallib" label followed by the text of Formsoin.c(5). It is drawn at
   ''' the "totalval" position.
   ''' </summary>
   Public Sub imprimertotalfse_new(ByRef limpa As Short, ByRef maxligfse As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
      Dim result3, wpos As Integer
      Dim w As String
      Dim textimp As String
      w = Space(255)
      result3 = GetPrivateProfileString(wsverso, "totallib", "", w, 250, fisisoinini)
      textimp = Left(w, result3)
      textimp = textimp & " " & Formsoin.c(5).Text
      w = Space(255)
      result3 = GetPrivateProfileString(wsverso, "totalval", "", w, 250, fisisoinini)
      w = Left(w, result3)
      ' A missing "totalval" key, or an X of 99999, means no total is drawn.
      If w = "" Then Exit Sub
      wpos = InStr(w, ",", CompareMethod.Text)
      If Val(Left(w, wpos - 1)) = 99999 Then Exit Sub
      ' When "totalhaut" is 1, the total goes on the current row limpa. Otherwise it goes on row
      ' maxligfse.
      If GetPrivateProfileint(wsverso, "totalhaut", 0, fisisoinini) = 1 Then
         e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("totalval", limpa), printer_Y("totalval", limpa))
      Else
         e.Graphics.DrawString(textimp, wfont, wpen.Brush, printer_X("totalval", maxligfse), printer_Y("totalval", maxligfse))
      End If
   End Sub

   ''' <summary>
   ''' Returns the horizontal position for KeyName. limp is not used here, so every row of a column
   ''' shares one X. For the pair 120,340 with vmargeg 10 and rapportimpression 2, X is (120+10)/2 =
   ''' 65.
   ''' </summary>
   Public Function printer_X(ByRef KeyName As String, ByRef limp As Short) As Single
      Dim wpos, res As Integer
      Dim w As String
      w = Space(255)
      res = GetPrivateProfileString(wsverso, KeyName, "0,0 ", w, 250, fisisoinini)
      ' The buffer is trimmed, its last remaining character is removed, and X is taken from the
      ' text before the first comma. CDbl throws if that text is not numeric.
      w = Trim(w)
      w = Left(w, Len(w) - 1)
      wpos = InStr(w, ",", CompareMethod.Text)
      printer_X = CSng((CDbl(Left(w, wpos - 1)) + vmargeg) / rapportimpression)
   End Function

   ''' <summary>
   ''' Returns the vertical position, moved down one interlignesfseimp per row. For the pair 120,340
   ''' on row 3, with interlignesfseimp 20, vmargeh 5 and rapportimpression 2, Y is (340+60+5)/2 =
   ''' 202.5.
   ''' </summary>
   Public Function printer_Y(ByRef KeyName As String, ByRef limp As Short) As Single
      Dim wpos, res As Integer
      Dim w As String
      w = Space(255)
      res = GetPrivateProfileString(wsverso, KeyName, "0,0 ", w, 250, fisisoinini)
      w = Trim(w)
      w = Left(w, Len(w) - 1)
      wpos = InStr(w, ",", CompareMethod.Text)
      ' A nonzero impald, set by imprimeruneligne_fse_new, adds ecart_ald before scaling.
      If impald <> 0 Then
         printer_Y = CSng(((CDbl(Right(w, Len(w) - wpos)) + (limp * interlignesfseimp)) + vmargeh + ecart_ald) / rapportimpression)
      Else
         printer_Y = CSng(((CDbl(Right(w, Len(w) - wpos)) + (limp * interlignesfseimp)) + vmargeh) / rapportimpression)
      End If
   End Function


End Module
