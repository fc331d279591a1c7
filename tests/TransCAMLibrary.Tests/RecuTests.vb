Imports System.IO
Imports System.Windows.Forms
Imports TransCAM_Library
Imports Xunit

<Collection("bibliotheque")>
Public Class RecuTests
    ''' <summary>
    ''' The receipt filled as an invoice is saved (gmanuelle.non_edit_rtf), from the practitioner's copy
    ''' of the template beside the program: one that can't be written (its folder gone) is reported, and
    ''' the next one is written, the template read for the first not being left open.
    ''' </summary>
    <Fact>
    Public Sub AReceiptThatCantBeWrittenDoesntStopTheNext()
        Dim programme = Path.GetDirectoryName(GetType(gmanuelle).Assembly.Location)
        Dim modele = Path.Combine(programme, "recu-test.rtf")
        Dim copie = Path.Combine(programme, "9912345678recu-test.rtf")
        File.WriteAllText(modele, "{\rtf1 Recu du cabinet}" & vbCrLf)
        Dim messages As New List(Of String)
        Dim reponses As New Timer With {.Interval = 200}
        AddHandler reponses.Tick, Sub()
                                      For Each fenetre In Application.OpenForms.Cast(Of Form)().ToList()
                                          If fenetre.Modal Then
                                              messages.Add(String.Join(" ", fenetre.Controls.Cast(Of Control)().Select(Function(c) c.Text)))
                                              fenetre.Close()
                                          End If
                                      Next
                                  End Sub
        Using base As New BaseDeTest()
            BaseDeTest.AjouterPraticien(accesbd32.bdd)
            structures_publiques_cps.identtableprat = 1
            reponses.Start()
            Try
                gmanuelle.non_edit_rtf("recu-test.rtf", Path.Combine(base.Dossier, "absent", "recu.rtf"))
                gmanuelle.non_edit_rtf("recu-test.rtf", Path.Combine(base.Dossier, "recu.rtf"))
            Finally
                reponses.Stop()
                File.Delete(modele)
                File.Delete(copie)
            End Try
            Assert.Single(messages)
            Assert.True(File.Exists(Path.Combine(base.Dossier, "recu.rtf")), String.Join(vbLf, messages))
            Assert.Equal("{\rtf1 Recu du cabinet}", File.ReadAllLines(Path.Combine(base.Dossier, "recu.rtf"))(0))
        End Using
    End Sub
End Class
