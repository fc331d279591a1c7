Imports System.Reflection
Imports TransCAM
Imports System.Windows.Forms
Imports Xunit

Public Class StartTests
    ''' <summary>
    ''' The start as the program's Main runs it: My.Application creates the main form, which must be
    ''' frmMain with its menu bar (the menus that every job is reached from).
    ''' </summary>
    <Fact>
    Public Sub TheStartCreatesTheMainWindowWithItsMenus()
        Dim app As New TransCAM.My.MyApplication()
        Dim nonPublic = BindingFlags.Instance Or BindingFlags.NonPublic
        GetType(TransCAM.My.MyApplication).GetMethod("OnCreateMainForm", nonPublic).Invoke(app, Nothing)
        Dim fenetre = Assert.IsType(Of frmMain)(GetType(TransCAM.My.MyApplication).GetProperty("MainForm", nonPublic).GetValue(app))
        Try
            Dim menus = fenetre.MainMenu1.Items.Cast(Of ToolStripItem)().Take(8).Select(Function(i) i.Text.Replace("&", "")).ToList()
            Assert.Equal({"Fichier", "Edition", "Fonction", "Transmission", "Gestion", "Paramètres", "Outils", "Fenêtre"}, menus)
            Assert.True(fenetre.IsMdiContainer)
        Finally
            fenetre.Dispose()
        End Try
    End Sub
End Class
