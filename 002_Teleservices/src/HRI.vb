' Turns a health-history web service response (ServiceHR.type_consulterHRResponse) into WinForms
' display rows: plain text lines in a ListBox, or multi-column items in a ListView chosen by a
' category index. HRIdateshospitalisation must run first on the same response. It fills the shared
' hospdatedeb/hospdatefin arrays, which encourshospitalisation reads to flag rows that fall inside
' a stay. aafficherhospitalisation reads the same arrays, together with hospind, to keep only the
' rows within one selected stay. Each fill walks the nested ContexteMA, Execution,
' PrestationFacturee, DetailDePrestation and Delivre collections, skipping absent levels, and
' alternates row colours through couleurgrille. Option Compare Text makes the string comparisons
' here, such as the nature codes, case-insensitive.
Option Compare Text
Imports System.ServiceModel
Imports structures_publiques_generalesVB

Module HRI
    ''' <summary>
    ''' Index into hospdatedeb/hospdatefin used by aafficherhospitalisation in detail mode. It must
    ''' point at a filled slot, which starts at 1 because slot 0 is only a placeholder.
    ''' </summary>
    Public hospind As Integer ' garde en mémoire l'hospitalisation active choisie dans le listview
    ''' <summary>
    ''' After HRIdateshospitalisation, slot 0 keeps the default Date and real stays occupy slots 1
    ''' upward. The array stays parallel with hospdatefin, so one index gives both ends of one stay.
    ''' </summary>
    Public hospdatedeb() As Date 'on garde en mémoire les dates de début et de fin des hospitalisations
    Public hospdatefin() As Date 'on garde en mémoire les dates de début et de fin des hospitalisations
    ''' <summary>
    ''' The methods below take a parameter with this same name, which shadows this field, so they
    ''' work on their argument and never read this field.
    ''' </summary>
    Public donnees_Histo_Response As ServiceHR.type_consulterHRResponse

    Public Sub logsoapmessage(message As String)

    End Sub

    ''' <summary>
    ''' Rebuilds the stay arrays from scratch on each call. Example: a response with two ContexteMA
    ''' carrying valid Debut and Fin gives arrays of length 3, with the stays at indices 1 and 2.
    ''' Entries with no hospitalisation, or with a bound failing IsDate, are skipped, so indices
    ''' count valid stays only, not ContexteMA positions.
    ''' </summary>
    Public Sub HRIdateshospitalisation(donnees_Histo_Response As ServiceHR.type_consulterHRResponse)
        Try
            ' Resetting to a single element discards previous stays and leaves slot 0 as the
            ' placeholder that the readers skip.
            ReDim hospdatedeb(0)
            ReDim hospdatefin(0)
            For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                If Not donnees_histo.Hospitalisation Is Nothing Then
                    If IsDate(donnees_histo.Hospitalisation.Debut) And IsDate(donnees_histo.Hospitalisation.Fin) Then
                        ' Both arrays grow by one together, so their new last index is the same;
                        ' that is why the end date is stored using hospdatedeb's count.
                        ReDim Preserve hospdatedeb(hospdatedeb.Count) ' dates pour z-order
                        ReDim Preserve hospdatefin(hospdatefin.Count) ' dates pour z-order
                        hospdatedeb(hospdatedeb.Count - 1) = donnees_histo.Hospitalisation.Debut
                        hospdatefin(hospdatedeb.Count - 1) = donnees_histo.Hospitalisation.Fin
                    End If
                End If
            Next

        Catch
            ' On failure only a popup is shown; the arrays keep the stays added before the error.
            teleservices_librairie.afficherPopUp("erreur HRIdateshospitalisation", PopupErreurType.Erreur, "")
        End Try
    End Sub

    ''' <summary>
    ''' Appends one text line per entry to the ListBox without clearing it first, so calling it
    ''' twice doubles the lines. An entry with a work stoppage gives an AT line; otherwise an entry
    ''' with a stay gives an HOS line. Only entries with neither are searched for acts and billed
    ''' services. The prefix (AT, HOS, ACT, PRE) tells the kind of line.
    ''' </summary>
    Public Sub hriremplirliste(donnees_Histo_Response As ServiceHR.type_consulterHRResponse, list_histo As ListBox)
        Try
            For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                If donnees_histo.ArretDeTravail Is Nothing Then
                    If donnees_histo.Hospitalisation Is Nothing Then
                        If Not donnees_histo.Execution Is Nothing Then
                            For Each prestation As ServiceHR.CURMEDContexteMAExecution In donnees_histo.Execution
                                If Not prestation Is Nothing Then
                                    ' An execution holding billed acts is listed from its acts
                                    ' only; its billed services are read only when ActeFacture is
                                    ' absent.
                                    If prestation.ActeFacture Is Nothing Then
                                        If Not prestation.PrestationFacturee Is Nothing Then
                                            For Each prestationfacturee As ServiceHR.CURMEDContexteMAExecutionPrestationFacturee In prestation.PrestationFacturee
                                                ' Without detail lines, a service is listed from its
                                                ' own Nature, and skipped when Nature is missing.
                                                If prestationfacturee.DetailDePrestation Is Nothing Then
                                                    If Not prestationfacturee.Nature Is Nothing Then
                                                        list_histo.Items.Add("PRE " & Format(prestationfacturee.Date, "dd/MM/yyyy") & " " &
                                                                              prestationfacturee.Nature.Code & " " &
                                                                    prestationfacturee.Nature.L & " " & prestationfacturee.Nature.Libelle)
                                                    End If
                                                Else
                                                    ' With detail lines, each delivered item becomes its
                                                    ' own PRE line, and the field order here is L then
                                                    ' Code, the reverse of the Nature line above.
                                                    For Each detailprest As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation In prestationfacturee.DetailDePrestation
                                                        If Not detailprest.Delivre Is Nothing Then
                                                            For Each detaildelivre As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre In detailprest.Delivre
                                                                list_histo.Items.Add("PRE " & Format(prestationfacturee.Date, "dd/MM/yyyy") & " " &
                                                                                                     detaildelivre.L & " " &
                                                                    detaildelivre.Code & " " & detaildelivre.Libelle)
                                                            Next

                                                        End If
                                                    Next
                                                End If
                                            Next
                                        End If
                                    Else '//////////////////actes

                                        For Each acte As ServiceHR.CURMEDContexteMAExecutionActeFacture In prestation.ActeFacture
                                            If Not acte Is Nothing Then
                                                ' One line per act: date, act code and label.
                                                list_histo.Items.Add("ACT " & Format(acte.Date, "dd/MM/yyyy") & " " & acte.Acte.Code & " " & acte.Acte.Libelle)
                                            End If
                                        Next
                                    End If

                                End If
                            Next
                        End If
                    Else '/////////////////////////hospitalisations

                        list_histo.Items.Add("HOS " & Format(donnees_histo.Hospitalisation.Debut, "dd/MM/yyyy") & " : " & Format(donnees_histo.Hospitalisation.Fin, "dd/MM/yyyy"))
                    End If
                Else
                    list_histo.Items.Add("AT  " & Format(donnees_histo.ArretDeTravail.Debut, "dd/MM/yyyy") & " : " & Format(donnees_histo.ArretDeTravail.Fin, "dd/MM/yyyy"))
                End If
            Next
        Catch e As Exception
            ' An exception stops the walk with a popup; lines added before it stay in the list.
            teleservices_librairie.afficherPopUp("Erreur.", PopupErreurType.Erreur, "")
        End Try
    End Sub
    ''' <summary>
    ''' Gives an empty string instead of failing when no exemption is present, so the result can go
    ''' straight into a ListView column.
    ''' </summary>
    Public Function exopfsipasnull(entree As ServiceHR.CURMEDContexteMAExecutionPrestationFacturee) As String
        If entree.Exoneration Is Nothing Then
            exopfsipasnull = ""
        Else
            exopfsipasnull = entree.Exoneration.Value
        End If
    End Function
    ''' <summary>
    ''' Same rule as exopfsipasnull, for billed acts.
    ''' </summary>
    Public Function exoafsipasnull(entree As ServiceHR.CURMEDContexteMAExecutionActeFacture) As String
        If entree.Exoneration Is Nothing Then
            exoafsipasnull = ""
        Else
            exoafsipasnull = entree.Exoneration.Value
        End If
    End Function
    ''' <summary>
    ''' Alternates row backgrounds by position: even indices (0, 2, 4) get CadetBlue, odd ones
    ''' AliceBlue. Callers pass the index of the row just added, so colours alternate over displayed
    ''' rows, not over source entries.
    ''' </summary>
    Public Function couleurgrille(ind As Long) As Color
        If ind Mod 2 = 0 Then
            couleurgrille = Color.CadetBlue
        Else
            couleurgrille = Color.AliceBlue
        End If
    End Function

    ''' <summary>
    ''' Returns "HOP" when the date falls inside any stored stay, bounds included, else an empty
    ''' string. The loop starts at 1 to skip the placeholder slot. Example: with stays 03/01–07/01
    ''' and 10/02–12/02, an act on 07/01 gives "HOP" and one on 08/01 gives "". Needs
    ''' HRIdateshospitalisation to have filled the arrays first.
    ''' </summary>
    Public Function encourshospitalisation(dateacte As Date) As String
        encourshospitalisation = ""
        For z As Long = 1 To hospdatedeb.Count - 1 Step 1
            If dateacte >= hospdatedeb(z) And dateacte <= hospdatefin(z) Then
                encourshospitalisation = "HOP"
            End If
        Next
    End Function
    ''' <summary>
    ''' Row filter. Outside detail mode every row passes; in detail mode only dates inside the stay
    ''' at hospind, bounds included, pass.
    ''' </summary>
    Public Function aafficherhospitalisation(dansdetail As Boolean, dateacte As Date) As Boolean
        If dansdetail = False Then
            aafficherhospitalisation = True
        Else
            If dateacte >= hospdatedeb(hospind) And dateacte <= hospdatefin(hospind) Then
                aafficherhospitalisation = True
            Else
                aafficherhospitalisation = False
            End If
        End If
    End Function

    ''' <summary>
    ''' Clears the ListView and refills it for one category chosen by index. Indices 0 to 3 select
    ''' ContexteMA of nature AM, RD, LB and OF; 4 selects work stoppages; 5 selects stays of nature
    ''' CP outside detail mode. Index 6, or 5 in detail mode, selects entries of nature TR.
    ''' dansdetailhop turns on hot tracking and, through aafficherhospitalisation, limits rows to
    ''' the stay at hospind. Column count and order differ per category and per kind of row, and any
    ''' other index leaves the list empty.
    ''' </summary>
    Public Sub hriremplirlistview(index As Integer, donnees_Histo_Response As ServiceHR.type_consulterHRResponse, list_histo As ListView, ByVal dansdetailhop As Boolean)
        If dansdetailhop = True Then
            list_histo.HotTracking = True
        Else
            list_histo.HotTracking = False
        End If

        Try
            list_histo.Items.Clear()
            If index = 0 Or index = 1 Or index = 2 Or index = 3 Then
                For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                    Dim nature As String = donnees_histo.Nature.Value
                    ' Each index keeps only its own nature code; under Option Compare Text the
                    ' match ignores case.
                    If (donnees_histo.Nature.Value = "AM" And index = 0) Or _
                        (donnees_histo.Nature.Value = "RD" And index = 1) Or _
                        (donnees_histo.Nature.Value = "LB" And index = 2) Or _
                        (donnees_histo.Nature.Value = "OF" And index = 3) Then
                        ' Entries carrying a stay become one text row and are not searched for
                        ' acts or services.
                        If donnees_histo.Hospitalisation Is Nothing Then
                            If Not donnees_histo.Execution Is Nothing Then
                                For Each prestation As ServiceHR.CURMEDContexteMAExecution In donnees_histo.Execution
                                    If Not prestation Is Nothing Then
                                        If prestation.ActeFacture Is Nothing Then
                                            If Not prestation.PrestationFacturee Is Nothing Then
                                                For Each prestationfacturee As ServiceHR.CURMEDContexteMAExecutionPrestationFacturee In prestation.PrestationFacturee
                                                    If prestationfacturee.DetailDePrestation Is Nothing Then
                                                        If Not prestationfacturee.Nature Is Nothing Then
                                                            If aafficherhospitalisation(dansdetailhop, prestationfacturee.Date) = True Then
                                                                ' Eight columns: stay flag, date, risk, nature code,
                                                                ' coefficient, nature label, executant label,
                                                                ' exemption.
                                                                list_histo.Items.Add(New ListViewItem(New String() {
                                                                                                            encourshospitalisation(prestationfacturee.Date),
                                                                                                            Format(prestationfacturee.Date, "dd/MM/yyyy"),
                                                                                                            prestationfacturee.Risque.Value,
                                                                                                            prestationfacturee.Nature.Code,
                                                                                                            Format(prestationfacturee.Coefficient, "####.##"),
                                                                                                            prestationfacturee.Nature.Libelle,
                                                                                                            prestation.Executant.AttributProf.Libelle,
                                                                                                            exopfsipasnull(prestationfacturee)
                                                                                                                          }))
                                                                ' The colour uses the index of the row just added,
                                                                ' so the alternation follows visible rows even when
                                                                ' the filter drops entries.
                                                                list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                                            End If
                                                        End If
                                                    Else
                                                        For Each detailprest As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestation In prestationfacturee.DetailDePrestation
                                                            If Not detailprest.Delivre Is Nothing Then
                                                                ' The OF category folds all delivered items of one
                                                                ' detail line into a single row. In the other branch
                                                                ' only index 2 lists each delivered item, so indices
                                                                ' 0 and 1 show nothing for detail lines.
                                                                If index = 3 Then
                                                                    Dim libcip As String = ""
                                                                    Dim dci As String = ""
                                                                    Dim codedci As String = ""
                                                                    Dim codecip As String = ""
                                                                    For Each detaildelivre As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre In detailprest.Delivre
                                                                        ' When several items share a kind, the last one
                                                                        ' wins. A CIP or LPP item sets the label, but only
                                                                        ' CIP sets codecip, so an LPP-only detail shows an
                                                                        ' empty code. A detail with no matching kind still
                                                                        ' yields a row, filled with empty strings.
                                                                        If detaildelivre.L = "CIP" Or detaildelivre.L = "LPP" Then
                                                                            libcip = detaildelivre.Libelle
                                                                            If detaildelivre.L = "CIP" Then codecip = detaildelivre.Code
                                                                        End If
                                                                        If detaildelivre.L = "DCI" Then
                                                                            dci = detaildelivre.Libelle
                                                                            codedci = detaildelivre.Code
                                                                        End If
                                                                    Next
                                                                    If aafficherhospitalisation(dansdetailhop, prestationfacturee.Date) = True Then
                                                                        ' Nine columns: stay flag, date, risk, quantity,
                                                                        ' label, DCI label, exemption, CIP code, DCI code.
                                                                        list_histo.Items.Add(New ListViewItem(New String() {
                                                                                                                 encourshospitalisation(prestationfacturee.Date),
                                                                                                                 Format(prestationfacturee.Date, "dd/MM/yyyy"),
                                                                                                                 prestationfacturee.Risque.Value,
                                                                                                                 Format(detailprest.Quantite, "####.##"),
                                                                                                                 libcip,
                                                                                                                 dci,
                                                                                                                 exopfsipasnull(prestationfacturee),
                                                                                                                 codecip,
                                                                                                                 codedci
                                                                                                                 }))
                                                                        list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                                                    End If
                                                                Else

                                                                    For Each detaildelivre As ServiceHR.CURMEDContexteMAExecutionPrestationFactureeDetailDePrestationDelivre In detailprest.Delivre
                                                                        If index = 2 Then 'on ajoute l'if si on ne veut que les LPP
                                                                            If aafficherhospitalisation(dansdetailhop, prestationfacturee.Date) = True Then
                                                                                ' Seven columns: stay flag, date, risk, quantity,
                                                                                ' item label, item code, exemption.
                                                                                list_histo.Items.Add(New ListViewItem(New String() {
                                                                                                                        encourshospitalisation(prestationfacturee.Date),
                                                                                                                        Format(prestationfacturee.Date, "dd/MM/yyyy"),
                                                                                                                        prestationfacturee.Risque.Value,
                                                                                                                        Format(detailprest.Quantite, "####.##"),
                                                                                                                        detaildelivre.Libelle,
                                                                                                                         detaildelivre.Code,
                                                                                                                        exopfsipasnull(prestationfacturee)
                                                                                                             }))
                                                                                list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                                                            End If
                                                                        End If
                                                                    Next
                                                                End If
                                                            End If
                                                        Next

                                                    End If
                                                Next
                                            End If
                                        Else '//////////////////actes
                                            For Each acte As ServiceHR.CURMEDContexteMAExecutionActeFacture In prestation.ActeFacture
                                                If Not acte Is Nothing Then
                                                    ' Acts carry no quantity, so that column is fixed at
                                                    ' "1"; seven columns in all, matching the service
                                                    ' rows' first columns.
                                                    Dim enter() As String = {
                                                        encourshospitalisation(acte.Date),
                                                        Format(acte.Date, "dd/MM/yyyy"),
                                                        acte.Risque.Value,
                                                        acte.Acte.Code,
                                                        "1",
                                                         acte.Acte.Libelle, exoafsipasnull(acte)}
                                                    Dim enrengr As New ListViewItem(enter)
                                                    ' The item is built before the filter and simply
                                                    ' dropped when the act lies outside the selected
                                                    ' stay.
                                                    If aafficherhospitalisation(dansdetailhop, acte.Date) = True Then
                                                        list_histo.Items.Add(enrengr)
                                                        list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                                    End If
                                                End If
                                            Next
                                        End If
                                    End If
                                Next
                            End If
                        Else '/////////////////////////hospitalisations

                            ' A stay row is a single-column item and skips
                            ' aafficherhospitalisation, so it shows in detail mode too.
                            list_histo.Items.Add("HOS " & Format(donnees_histo.Hospitalisation.Debut, "dd/MM/yyyy") & " : " & Format(donnees_histo.Hospitalisation.Fin, "dd/MM/yyyy"))
                            list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                        End If
                    End If
                Next
            ElseIf index = 4 Then '/////////////////////at
                ' Work stoppages are taken from every entry regardless of nature. The first column
                ' stays empty because no stay flag is computed here.
                For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                    Dim nature As String = donnees_histo.Nature.Value
                    If Not donnees_histo.ArretDeTravail Is Nothing Then
                        ' In detail mode the stoppage is kept only when its start date lies inside
                        ' the selected stay; its end date is not checked.
                        If aafficherhospitalisation(dansdetailhop, donnees_histo.ArretDeTravail.Debut) = True Then
                            list_histo.Items.Add(New ListViewItem(New String() {"",
                                                 Format(donnees_histo.ArretDeTravail.Debut, "dd/MM/yyyy"),
                                                 Format(donnees_histo.ArretDeTravail.Fin, "dd/MM/yyyy")}))
                            list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                        End If
                    End If
                Next
            ElseIf index = 5 And dansdetailhop = False Then '///////////////////hospitalisations seulement
                For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                    Dim nature As String = donnees_histo.Nature.Value
                    ' Only CP entries qualify, and only when they have a stay whose bounds both
                    ' pass IsDate and at least one execution. There is one row per execution, so a
                    ' stay with three executions gives three rows with the same dates.
                    If donnees_histo.Nature.Value = "CP" Then
                        If Not donnees_histo.Hospitalisation Is Nothing Then
                            If IsDate(donnees_histo.Hospitalisation.Debut) And IsDate(donnees_histo.Hospitalisation.Fin) Then
                                If Not donnees_histo.Execution Is Nothing Then
                                    For Each hospitalisation As ServiceHR.CURMEDContexteMAExecution In donnees_histo.Execution
                                        If hospitalisation.ActeFacture Is Nothing Then
                                            ' The second column is the stay length in whole days
                                            ' from DateDiff: Debut 03/01 and Fin 07/01 give 4.
                                            ' Both branches build the same six columns.
                                            list_histo.Items.Add(New ListViewItem(New String() {
                                                    Format(donnees_histo.Hospitalisation.Debut, "dd/MM/yyyy"),
                                                    Format(DateDiff(DateInterval.Day, donnees_histo.Hospitalisation.Debut, donnees_histo.Hospitalisation.Fin), "####0"),
                                                    donnees_histo.ServiceFacture.Risque.Value,
                                                    hospitalisation.Cadre.Libelle,
                                                    "",
                                                    hospitalisation.Cadre.Code
                                                  }))
                                        Else
                                            list_histo.Items.Add(New ListViewItem(New String() {
                                                    Format(donnees_histo.Hospitalisation.Debut, "dd/MM/yyyy"),
                                                    Format(DateDiff(DateInterval.Day, donnees_histo.Hospitalisation.Debut, donnees_histo.Hospitalisation.Fin), "####0"),
                                                    donnees_histo.ServiceFacture.Risque.Value,
                                                    hospitalisation.Cadre.Libelle,
                                                     "",
                                                     hospitalisation.Cadre.Code}))
                                        End If
                                        ' This branch only runs with dansdetailhop False, so the
                                        ' check always passes: each row is coloured and hot
                                        ' tracking is turned on.
                                        If aafficherhospitalisation(dansdetailhop, donnees_histo.Hospitalisation.Debut) = True Then
                                            list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                            list_histo.HotTracking = True
                                        End If
                                    Next
                                End If
                            End If
                        End If
                    End If
                Next
            ElseIf index = 6 Or (index = 5 And dansdetailhop) Then
                ' For nature TR, only billed services without detail lines are shown; acts and
                ' detail lines are skipped.
                For Each donnees_histo As ServiceHR.CURMEDContexteMA In donnees_Histo_Response.CURMED.ContexteMA
                    Dim nature As String = donnees_histo.Nature.Value
                    If donnees_histo.Nature.Value = "TR" Then

                        If Not donnees_histo.Execution Is Nothing Then
                            For Each prestation As ServiceHR.CURMEDContexteMAExecution In donnees_histo.Execution
                                If Not prestation Is Nothing Then
                                    If prestation.ActeFacture Is Nothing Then
                                        If Not prestation.PrestationFacturee Is Nothing Then
                                            For Each prestationfacturee As ServiceHR.CURMEDContexteMAExecutionPrestationFacturee In prestation.PrestationFacturee
                                                If prestationfacturee.DetailDePrestation Is Nothing Then
                                                    If Not prestationfacturee.Nature Is Nothing Then
                                                        If aafficherhospitalisation(dansdetailhop, prestationfacturee.Date) = True Then
                                                            ' Five columns. The last one shows "oui" when an
                                                            ' exemption exists, instead of its value as the
                                                            ' other categories do.
                                                            list_histo.Items.Add(New ListViewItem(New String() {
                                                                                            encourshospitalisation(prestationfacturee.Date),
                                                                                            Format(prestationfacturee.Date, "dd/MM/yyyy"), prestationfacturee.Risque.Value,
                                                                                            prestationfacturee.Nature.Libelle, IIf(prestationfacturee.Exoneration Is Nothing, "", "oui")}))
                                                            list_histo.Items(list_histo.Items.Count - 1).BackColor = couleurgrille(list_histo.Items.Count - 1)
                                                        End If
                                                    End If
                                                End If
                                            Next
                                        End If

                                    End If
                                End If
                            Next
                        End If
                    End If
                Next

            End If

            list_histo.Refresh()
        Catch e As Exception
            ' Any exception, such as reading Value on a missing Nature or Risque, ends the fill
            ' with a popup; rows added before it stay and no refresh is called.
            teleservices_librairie.afficherPopUp("Erreur.", PopupErreurType.Erreur, "")
        End Try
    End Sub
End Module
