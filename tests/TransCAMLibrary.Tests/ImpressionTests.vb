Imports System.IO
Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class ImpressionTests
    ''' <summary>
    ''' Fichier > Imprimer feuille with the automatic print option: the care sheet of the card read
    ''' goes to this machine's default printer (CUPS's PDF queue) as a new job.
    ''' </summary>
    <Fact>
    Public Sub TheCareSheetPrintsToTheDefaultPrinter()
        Using base As New BaseDeTest()
            Assert.True(CarteDeTest.LireCarteVitale(base, New HoteDeTest()))
            ' The card's one beneficiary, chosen for the sheet.
            structures_publiques_cartevitale.benec = 1
            ' The printed forms' sections of the practitioner's specialty, as the CPS read sets them.
            donfds.initparfds()
            File.WriteAllText(structures_publiques_librairie.tcecini, "[options]" & vbLf & "xmlimprimauto=1" & vbLf)
            Dim avant = DernierTravail()
            interface_entree_Transmission.impressionNouvelleFeuilleLib()
            Assert.True(DernierTravail() > avant)
        End Using
    End Sub

    ''' <summary>The number of the last job that CUPS was given (lpstat lists them as PDF-n).</summary>
    Private Shared Function DernierTravail() As Integer
        Using p = Process.Start(New ProcessStartInfo("lpstat", "-W all -o") With {.UseShellExecute = False, .RedirectStandardOutput = True})
            Dim sortie = p.StandardOutput.ReadToEnd()
            p.WaitForExit()
            Return sortie.Split({vbLf}, StringSplitOptions.RemoveEmptyEntries).Select(Function(l) CInt(l.Split(" "c)(0).Split("-"c).Last())).DefaultIfEmpty(0).Max()
        End Using
    End Function
End Class
