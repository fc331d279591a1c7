Imports System.IO
Imports System.Runtime.Remoting.Messaging
Imports System.Windows.Forms
Imports TransCAM
Imports TransCAM_Library
Imports Xunit

' The TLA, the portable Vitale reader of visits, is the stand-in's: its memory is tla.txt of the
' cards' folder (the shipped one: no FSE range yet, a practitioner's visit with two Vitale cards
' read and one FSE made on it).
<Collection("bibliotheque")>
Public Class TlaTests
    ' The library's host: the program's own for the CPS PIN that the TLA asks; the care sheet's calls
    ' (not open here) are only noted.
    Private Class HoteDuTla
        Inherits HoteDeTest
        Public Overrides Function Invoke(msg As IMessage) As IMessage
            If CType(msg, IMethodCallMessage).MethodName = "demandeCodePinTLA" Then Call New Interface_pour_library_transCAM_entree().demandeCodePinTLA()
            Return MyBase.Invoke(msg)
        End Function
    End Class

    ''' <summary>
    ''' Outils > Mettre A jour TLA registers the connected terminal with the FSE range it offers;
    ''' the TLA tab of Préparation des feuilles de soins brings back the visit (Retour de visite):
    ''' the FSE made on the terminal is stored as a signed FSE of its lot criterion, the two Vitale
    ''' cards read on the visit are taken, and the terminal is emptied of them.
    ''' </summary>
    <Fact>
    Public Sub TheTerminalIsRegisteredAndItsVisitComesBack()
        Dim culture = Threading.Thread.CurrentThread.CurrentCulture
        Threading.Thread.CurrentThread.CurrentCulture = New Globalization.CultureInfo("fr-FR")
        Try
            Using base As New BaseDeTest(), assureur As New AssureurDeTest(base.Dossier)
                assureur.Preparer(42)
                structures_publiques_librairie.fisisoinini = Path.Combine(base.Dossier, "transcam.ini")
                File.AppendAllLines(Path.Combine(base.Dossier, "tcsoin.ini"), {"TLA=1", "toutTLA=1"})
                File.AppendAllLines(Path.Combine(base.Dossier, "fisisv32.ini"), {"[Options]", "repdll=" & Path.Combine(assureur.Racine, "stubs/native/bin/1.40.14")})
                structures_publiques_generales.fisisv32ini = Path.Combine(base.Dossier, "fisisv32.ini")
                File.Copy(Path.Combine(assureur.Racine, "stubs/native/cartes/tla.txt"), Path.Combine(base.Dossier, "tla.txt"))
                TransCAM_Library.Declarat.modeTLA = True
                structures_publiques_librairie.interface_librairie = CType(New HoteDuTla().GetTransparentProxy(), Formsoin_interface)
                ' The care sheet's records, as the start makes them.
                Strfse.facfse.Initialize()
                For i = 0 To 19
                    structures_publiques_cartevitale.patient(i) = New structures_publiques_cartevitale.donnpatass()
                Next

                Choisir(Sub(f) f.MettreAJourTLAToolStripMenuItem.PerformClick(), Bouton("Yes"))
                Assert.Equal({"TLA0000001", "1"}, {CStr(BaseDeTest.Lire("select numeroSerie from TLA")(0)), CStr(BaseDeTest.Lire("select enteteNumeroFse from TLA")(0))})

                ' The PIN asked when the CPS is not active, the visit return confirmed, its summary read.
                Dim bilan = ""
                Dim repondre As Action(Of Form) =
                    Sub(f)
                        Dim texte = CStr(f.GetType().GetField("msgbox_text", Reflection.BindingFlags.Instance Or Reflection.BindingFlags.NonPublic)?.GetValue(f))
                        If TypeOf f Is Teleservices.fcodepin2 Then
                            Saisir("4321", "OK")(f)
                        ElseIf texte.StartsWith("Voulez-vous commencer") Then
                            Bouton("Yes")(f)
                        Else
                            bilan = texte
                        End If
                    End Sub
                Choisir(Sub(f) f.trSign.PerformClick(),
                        Sub(f)
                            Dim ecran = DirectCast(f, SignFSE)
                            ' The TLA tab clicked: the tab control selects it, then tells the press and the click.
                            ecran.Tabstrip1.SelectedIndex = 1
                            For Each evenement In {"OnMouseDown", "OnClick"}
                                GetType(Control).GetMethod(evenement, Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).
                                    Invoke(ecran.Tabstrip1, {New MouseEventArgs(MouseButtons.Left, 1, 0, 0, 0)})
                            Next
                            ecran.comboPrat.SelectedIndex = 1
                            ecran.bTLA3.PerformClick()
                        End Sub,
                        repondre, repondre, repondre)
                Assert.Contains("FSE TLA signées : 1", bilan)
                Assert.Contains("Données bénéficiaires : 2", bilan)
                Assert.Equal({"E", "B2991234567011310002"}, BaseDeTest.Lire("select SDES_TYPE_FSE, SDES_REGROUP_LOT from stockage_DES where SDES_NO_FACT_TLA = 1000001").Select(Function(v) CStr(v)).ToArray())
                Assert.DoesNotContain(File.ReadAllLines(Path.Combine(base.Dossier, "tla.txt")), Function(l) l.StartsWith("72|"))
            End Using
        Finally
            TransCAM_Library.Declarat.modeTLA = False
            Threading.Thread.CurrentThread.CurrentCulture = culture
        End Try
    End Sub
End Class
