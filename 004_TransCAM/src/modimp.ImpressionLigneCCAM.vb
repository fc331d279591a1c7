' Draws the amounts and text of a printed page onto the Graphics of a PrintPageEventArgs. Each
' value is placed at the positions printer_X and printer_Y give for a named zone and a line.
' imprimeruneligne_fse_acteCCAM_new gathers the items of one entry into a detail string, a
' designation string and several totals, then passes each one to a small routine for its zone.
' Four of these routines (c2, c4, c5, c6) skip blank text and draw nothing when the apercu key in
' the impressions section of tcecini is 1. Fonts, pens and billing data come from module-level
' state shared with the rest of the partial module.
Option Compare Text
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Partial Module modimp

#Region "Déclarations"

    'N°6681 GestionCarteCPS

#End Region

#Region "Impression sources"

#Region "IMPRESSION DU TOTAL en Euro"

    ''' <summary>
    ''' Reads the totaleuro entry of the wsverso section in fisisoinini and uses its first
    ''' comma-separated field as a switch. The value 99999 draws no amount; any other value prints
    ''' the total in the totaleuro zone of line maxligfse. With devisetarif = 0 the total goes
    ''' through franceuro first; otherwise it prints as stored.
    ''' </summary>
    Public Sub imprimertotaleneuro_new(ByRef limpa As Short, ByRef maxligfse As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim textimp As String = ""
        Dim WSCPS As Object
        Dim ch As String
        Dim ch1 As String
        ch = Space(255)
        WSCPS = GetPrivateProfileString(wsverso, "totaleuro", "", ch, 250, fisisoinini)
        ch = Left(ch, WSCPS)
        ' A missing key leaves ch empty, and nothing is drawn.
        If ch <> "" Then
            WSCPS = InStr(ch, ",")
            ch1 = Left(ch, WSCPS - 1)
            If Val(ch1) <> 99999 Then
                If devisetarif = 0 Then 'non selectionné
                    ' #######0.00 keeps at least one integer digit and two decimals, so 0.5 prints
                    ' as 0.50 and 1234.5 as 1234.50.
                    textimp = VB6.Format(franceuro(facfse.ident.mttotal), "#######0.00")
                    e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("totaleuro", maxligfse)), CSng(printer_Y("totaleuro", maxligfse)))
                Else 'selectionné
                    textimp = VB6.Format(facfse.ident.mttotal, "#######0.00")
                    e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("totaleuro", maxligfse)), CSng(printer_Y("totaleuro", maxligfse)))
                End If
            Else
                ' With the switch at 99999, textimp is still empty here, so nothing visible is
                ' drawn.
                e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("totaleuro", maxligfse)), CSng(printer_Y("totaleuro", maxligfse)))
            End If
        End If
        Return

    End Sub

#End Region

    ''' <summary>
    ''' Draws an amount in zone c4 of line limpa; blank text or apercu = 1 leaves the page
    ''' unchanged.
    ''' </summary>
    Public Sub imprimer_montantid_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) = "" Then Exit Sub

        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Return

        e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("c4", limpa)), CSng(printer_Y("c4", limpa)))

    End Sub

    ''' <summary>
    ''' Draws in zone c5 and also skips a count of 0. The caller's Str(0) gives " 0", which equals
    ''' "0" once trimmed.
    ''' </summary>
    Public Sub imprimer_nbik_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) = "" Then Exit Sub
        If Trim(textimp) = "0" Then Exit Sub

        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Return

        e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("c5", limpa)), CSng(printer_Y("c5", limpa)))

    End Sub

    ''' <summary>
    ''' Draws in zone c6, with the same skip rules as the c4 routine.
    ''' </summary>
    Public Sub imprimer_montantik_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        If Trim(textimp) = "" Then Exit Sub
        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Return
        e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("c6", limpa)), CSng(printer_Y("c6", limpa)))
    End Sub

    ''' <summary>
    ''' Draws in zone c2, with the same skip rules as the c4 routine.
    ''' </summary>
    Public Sub imprimer_montantpercu_new(ByRef textimp As String, ByRef limpa As Short, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        If Trim(textimp) = "" Then Exit Sub

        If GetPrivateProfileint("impressions", "apercu", 0, tcecini) = 1 Then Return

        e.Graphics.DrawString(textimp, wfont, wpen.Brush, CSng(printer_X("c2", limpa)), CSng(printer_Y("c2", limpa)))

    End Sub

    ''' <summary>
    ''' Prints entry lignepresta of saisiefse as line ligneimp. Its prestfac array holds indexes
    ''' into facfse.prest, ended by the first 0, and at most 202 are read. IK, IKM and IKS items
    ''' feed the IK count and IK amount; ID and the IF codes feed a separate total. All other items
    ''' feed the designation text and their own total. Every item's montantpaye also adds to the
    ''' grand total.
    ''' </summary>
    Public Sub imprimeruneligne_fse_acteCCAM_new(ByVal lignepresta As Integer, ByVal ligneimp As Integer, ByVal fsedre As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        Dim i As Short
        Dim t As Boolean
        Dim totaleuro As Double
        Dim totalik As Double
        Dim totalpaye As Double
        Dim nbik As Double
        Dim textimp As String = ""
        Dim num As Object
        Dim fichierthe As String
        Dim textotal As Double
        Dim z As String = ""
        Dim l As Short
        Dim coefficient As Object
        Dim textimp1 As String
        Dim j As Short
        Dim [mod] As Object
        Dim im As Short

        ' With no first item, nothing is printed and radia_ion stays as it is.
        If saisiefse(lignepresta).prestfac(0) = 0 Then Return
        ' radia_ion collects one identification per printed entry, joined with /. An appasaisi
        ' with no row in appareils adds an empty part after the separator.
        If radia_ion <> "" Then radia_ion = radia_ion + "/"
        sqlstr = "select * from appareils where ident=" & Trim(Str(saisiefse(lignepresta).appasaisi)) & ""
        num = bdd.OpenRecordset(sqlstr, DAO.RecordsetTypeEnum.dbOpenSnapshot)
        If num.EOF And num.BOF Then
            fichierthe = ""
        Else
            num.MoveFirst()
            fichierthe = videsinull(num.fields("identification"))
        End If
        radia_ion = radia_ion + fichierthe
        num.Close()

        z = ""
        For j = 0 To 201
            If saisiefse(lignepresta).prestfac(j) = 0 Then Exit For
            ' z joins the non-empty actedetail and detaildent values with +, so values A and then
            ' B give A+B.
            If facfse.prest(saisiefse(lignepresta).prestfac(j)).actedetail <> "" Then
                If z = "" Then
                Else
                    z += "+"
                End If
                z += facfse.prest(saisiefse(lignepresta).prestfac(j)).actedetail
            End If
            If facfse.prest(saisiefse(lignepresta).prestfac(j)).detaildent <> "" Then
                If z = "" Then
                Else
                    z += "+"
                End If
                z += facfse.prest(saisiefse(lignepresta).prestfac(j)).detaildent
            End If
            ' The modifier text is built as: five spaces, the four modAMO values run together, two
            ' spaces, associationCCAM(), two spaces, then remboursementexceptionnelCCAM(). It is
            ' built for every item but used only in the designation branch.
            [mod] = "     "

            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).modCCAM.modAMO(1)
            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).modCCAM.modAMO(2)
            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).modCCAM.modAMO(3)
            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).modCCAM.modAMO(4)

            [mod] &= "  "
            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).associationCCAM()
            [mod] &= "  "
            [mod] &= facfse.prest(saisiefse(lignepresta).prestfac(j)).remboursementexceptionnelCCAM()

            totalpaye += facfse.prest(saisiefse(lignepresta).prestfac(j)).montantpaye
            Select Case facfse.prest(saisiefse(lignepresta).prestfac(j)).presta_Renamed
                Case "IK", "IKM", "IKS"
                    totalik += facfse.prest(saisiefse(lignepresta).prestfac(j)).montantpaye
                    nbik += facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite * arrondi1(facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient / facfse.prest(saisiefse(lignepresta).prestfac(j)).diviseur)
                Case "ID", "IF", "IFA", "IFN", "IFO", "IFP", "IFR", "IFS"
                    totaleuro += facfse.prest(saisiefse(lignepresta).prestfac(j)).montantpaye
                Case Else
                    textotal += facfse.prest(saisiefse(lignepresta).prestfac(j)).montantpaye
                    If textimp <> "" Then textimp += "+"
                    If facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite <> 1 Then
                        ' Whole-number test: assigning to a Short rounds the value. A quantite of
                        ' 2 stays 2 and prints "2", while 1.5 becomes 2, differs, and prints "1.5"
                        ' with one decimal.
                        l = facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite
                        If l = facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite Then
                            textimp &= VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite, "##0")
                        Else
                            textimp &= VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(j)).quantite, "##0.0")
                        End If
                    End If

                    textimp &= [mod]

                    ' The coefficient uses the same test, and values of 1 are left out, as is a
                    ' diviseur of 1. Quantite 2, coefficient 1.5 and diviseur 2 append 2, the
                    ' modifier text, 1.5 and /2.
                    If facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient <> 1 Then
                        l = facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient
                        If l = facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient Then
                            textimp &= VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient, "##0")
                        Else
                            textimp &= VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(j)).coefficient, "##0.0")
                        End If
                    End If
                    If facfse.prest(saisiefse(lignepresta).prestfac(j)).diviseur <> 1 Then
                        textimp &= "/" + VB6.Format(facfse.prest(saisiefse(lignepresta).prestfac(j)).diviseur, "0")
                    End If
            End Select
        Next

        ' impald becomes 0 only for aldfse "N" and -1 (the VB True value) for anything else,
        ' including an empty value.
        If facfse.ident.aldfse = "N" Then
            impald = 0

        Else
            impald = -1

        End If


        imprimer_datesaisie_new(saisiefse(lignepresta).datesaisie, Val(ligneimp), e)
        ' The detail string is left off when fsedre is "2".
        If fsedre <> "2" Then
            imprimer_detail_new(z, Val(ligneimp), e)
        End If

        imprimer_designation_new(textimp, Val(ligneimp), e)
        ' Each total is printed only when non-zero; the labels just jump past its call.
        If textotal = 0 Then GoTo saut1
        textimp1 = VB6.Format(textotal, "##0.00")
        imprimer_montantpercu_new(textimp1, Val(ligneimp), e)
saut1:
        If totaleuro = 0 Then GoTo saut2
        textimp1 = VB6.Format(totaleuro, "##0.00")
        imprimer_montantid_new(textimp1, Val(ligneimp), e)
saut2:
        ' The count is always passed. Str adds a leading space to positive numbers, so 30 becomes
        ' " 30", which imprimer_nbik_new trims.
        textimp1 = Str(nbik)
        imprimer_nbik_new(textimp1, Val(ligneimp), e)

        If totalik = 0 Then GoTo saut3
        textimp1 = VB6.Format(totalik, "##0.00")
        imprimer_montantik_new(textimp1, Val(ligneimp), e)
saut3:
        ' The grand total covers every item, including IK, ID and IF ones.
        If totalpaye = 0 Then GoTo saut4
        textimp1 = VB6.Format(totalpaye, "##0.00")
        imprimer_montantdu_new(textimp1, Val(ligneimp), e)
saut4:

        Return
    End Sub

    ''' <summary>
    ''' Right-aligns Texte against a point read from the r&lt;numero&gt; key of the wsrecto section
    ''' in fisisoinini, stored as x,y. Example: the value 500,120 and a text 80 wide in wfont draws
    ''' from x 420 at y 120, so the text's right edge sits at 500.
    ''' </summary>
    Public Sub imprimer_zone_de_texte_fin_new(ByRef numero As Object, ByRef Texte As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim fisisousettings As String
        Dim imprdonnee As Object
        Dim slap As Integer

        If Texte <> "" Then
            fisisousettings = Space(255)
            imprdonnee = GetPrivateProfileString(wsrecto, "r" & numero, "0,0 ", fisisousettings, 250, fisisoinini)
            fisisousettings = Left(fisisousettings, imprdonnee)
            slap = InStr(fisisousettings, ",")
            If fisisousettings <> "" Then

                Dim SizeString As SizeF

                SizeString = e.Graphics.MeasureString(Texte, wfont)
                e.Graphics.DrawString(Texte, wfont, wpen.Brush, CSng(CDbl(Mid(fisisousettings, 1, slap - 1)) - SizeString.Width), CSng(CDbl(Right(fisisousettings, Len(fisisousettings) - slap))))
            End If
        End If
        Return
    End Sub

#End Region

End Module
