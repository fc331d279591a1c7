Imports System.Globalization
Imports System.Threading
Imports System.Windows.Forms
Imports TransCAM
Imports Xunit
Imports cps = structures_publiques_cps

' Gestion's deposit at the bank, acts' statistics and third-party payments to come, chosen from the
' main window's menu on a fresh base where the current practitioner is number 1.
<Collection("bibliotheque")>
Public Class GestionTests
    ''' <summary>
    ''' Adds one row to the table through the shared test base; champs alternates field name and
    ''' value, so ("identps", 1) sets identps to 1.
    ''' </summary>
    Private Shared Sub Ajouter(table As String, ParamArray champs() As Object)
        Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset(table)
        rs.AddNew()
        For i = 0 To champs.Length - 1 Step 2
            rs.Fields(CStr(champs(i))).Value = champs(i + 1)
        Next
        ' Update writes the row that AddNew started; without it the row is not stored.
        rs.Update()
    End Sub

    ''' <summary>
    ''' Remise en banque lists the patients' payments of the practitioner not yet deposited (not the
    ''' insurers' parts, another practitioner's or those deposited), under the practitioner's bank;
    ''' the rows selected are marked deposited and leave the list. With no bank of the practitioner
    ''' it says so and opens nothing.
    ''' </summary>
    <Fact>
    Public Sub TheSelectedPaymentsAreDepositedAtThePractitionersBank()
        Using base As New BaseDeTest()
            ' Practitioner 1 is the current one, so only payments with identps 1 are that
            ' practitioner's.
            cps.identtableprat = 1
            Dim ouvert = False
            ' With no row yet in banquemedecin, the menu must not show the deposit window;
            ' whatever window does show is noted here, then closed by Choisir because it has no
            ' result.
            Choisir(Sub(f) f.gremiseenbanque.PerformClick(), Sub(f) ouvert = TypeOf f Is fremiseenbanque)
            Assert.False(ouvert)

            ' These three fields make the label "30004/01234/5678" checked below.
            Ajouter("banquemedecin", "codebanque", "30004", "codeguichet", "01234", "numerodecompte", 5678)
            ' Of the five payments, only 1 and 2 should be listed: 3 is the insurer's part
            ' (typetierspayant CPAM), 4 is practitioner 2's, and 5 is already marked "R".
            Ajouter("paiements", "identpaiement", 1, "identps", 1, "patient", "DURAND LÉA", "montantpaye", 30.0, "typetierspayant", "", "remisenbanque", "", "datepaiement", #1/10/2026#)
            Ajouter("paiements", "identpaiement", 2, "identps", 1, "patient", "MARTIN PAUL", "montantpaye", 20.0, "typetierspayant", "", "remisenbanque", "", "datepaiement", #1/11/2026#)
            Ajouter("paiements", "identpaiement", 3, "identps", 1, "patient", "MARTIN PAUL", "montantpaye", 0.0, "montantdu", 15.0, "typetierspayant", "CPAM", "remisenbanque", "")
            Ajouter("paiements", "identpaiement", 4, "identps", 2, "patient", "DURAND LÉA", "montantpaye", 30.0, "typetierspayant", "", "remisenbanque", "")
            Ajouter("paiements", "identpaiement", 5, "identps", 1, "patient", "DURAND LÉA", "montantpaye", 25.0, "typetierspayant", "", "remisenbanque", "R")
            Dim banque = "", avant As New List(Of String), apres = -1
            Choisir(Sub(f) f.gremiseenbanque.PerformClick(),
                    Sub(f)
                        Dim remise = DirectCast(f, fremiseenbanque)
                        banque = remise.Labelbanque.Text
                        ' Cells 1 and 4 hold the patient and the amount, giving lines such as
                        ' "DURAND LÉA 30.00" in the current culture.
                        avant = remise.Gridreb.Rows.Cast(Of DataGridViewRow)().Select(Function(r) CStr(r.Cells(1).Value) & " " & CStr(r.Cells(4).Value)).ToList()
                        remise.Gridreb.ClearSelection()
                        ' Only the first row (payment 1, DURAND LÉA) is selected, so after the
                        ' deposit one row (MARTIN PAUL) is left.
                        remise.Gridreb.Rows(0).Selected = True
                        remise.cmdRemettre.PerformClick()
                        apres = remise.Gridreb.Rows.Count
                    End Sub)

            Assert.Equal("30004/01234/5678", banque)
            Assert.Equal({"DURAND LÉA " & 30.ToString("0.00"), "MARTIN PAUL " & 20.ToString("0.00")}, avant)
            Assert.Equal(1, apres)
            Dim rs = TransCAM_Library.accesbd32.bdd.OpenRecordset("select identpaiement, remisenbanque from paiements order by identpaiement")
            Dim remises As New List(Of String)
            Do Until rs.EOF
                remises.Add(CStr(rs.Fields("remisenbanque").Value))
                rs.MoveNext()
            Loop
            ' In identpaiement order, payment 1 is now "R", payments 2 to 4 are unchanged, and
            ' payment 5 was already "R".
            Assert.Equal({"R", "", "", "", "R"}, remises)
        End Using
    End Sub

    ''' <summary>
    ''' The statistics count the practitioner's stored acts of the period by code, with their amount.
    ''' </summary>
    <Fact>
    Public Sub TheActsOfThePeriodAreCountedByCode()
        Dim culture = Thread.CurrentThread.CurrentCulture
        ' Under fr-FR the amounts print with a comma ("50,00") and the typed dates are read day
        ' first; the former culture is put back in Finally, even if an assertion fails.
        Thread.CurrentThread.CurrentCulture = New CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest()
                cps.identtableprat = 1
                ' Each tuple is (code, price, date, practitioner). Only the G acts of 10 Jan and 2
                ' Mar and the V act of 1 Feb 2026 belong to practitioner 1 within 2026, which
                ' gives G 2 × 25 = 50,00 and V 1 × 35 = 35,00.
                For Each acte In {("G", 25.0, #1/10/2026#, 1), ("G", 25.0, #3/2/2026#, 1), ("V", 35.0, #2/1/2026#, 1), ("G", 25.0, #12/31/2025#, 1), ("G", 25.0, #1/15/2026#, 2)}
                    Ajouter("actes", "prestation", acte.Item1, "prixacte", acte.Item2, "datefse", acte.Item3, "idps", acte.Item4)
                Next
                Dim lignes As New List(Of String)
                Choisir(Sub(f) f.gstatactes.PerformClick(),
                        Sub(f)
                            Dim stat = DirectCast(f, fstatactes)
                            stat.Text1.Text = "01/01/2026"
                            stat.Text2.Text = "31/12/2026"
                            stat.cmdCalculer.PerformClick()
                            ' Each grid row becomes its cells' values joined by spaces, such as "G
                            ' 2 50,00".
                            lignes = stat.Gridreb.Rows.Cast(Of DataGridViewRow)().Select(Function(r) String.Join(" ", r.Cells.Cast(Of DataGridViewCell)().Select(Function(c) CStr(c.Value)))).ToList()
                        End Sub)

                Assert.Equal({"G 2 50,00", "V 1 35,00"}, lignes)
            End Using
        Finally
            Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
