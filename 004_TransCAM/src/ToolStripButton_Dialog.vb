Option Compare Text
Option Strict Off
Option Explicit On
''' <summary>
''' The toolbar settings: image size, position and button text, shown on a copy of the bar
''' (ToolStripExemple) read by load_toolbar and written back by save_toolbar.
''' </summary>
Friend Class ToolStripButton_Dialog
	Inherits System.Windows.Forms.Form

	Private Sub ToolStripButton_Dialog_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
		load_toolbar(ToolStripExemple)
		Select Case ToolStripExemple.Dock
			Case DockStyle.Right
				CBancrage.Text = "A droite"
			Case DockStyle.Bottom
				CBancrage.Text = "En bas"
			Case DockStyle.Left
				CBancrage.Text = "A gauche"
			Case Else
				CBancrage.Text = "En haut"
		End Select
		ToolStripExemple.Dock = DockStyle.Top
	End Sub

	Private Sub cmdOK_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdOK.Click
		save_toolbar(ToolStripExemple)
		Me.Close()
	End Sub

	Private Sub cmdCancel_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdCancel.Click
		Me.Close()
	End Sub
End Class
