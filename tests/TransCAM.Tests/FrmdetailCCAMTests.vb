Imports System.Reflection
Imports System.Windows.Forms
Imports TransCAM
Imports Xunit

Public Class FrmdetailCCAMTests
    ''' <summary>
    ''' The CCAM detail screen holds its line fields in control arrays: entering the activity field of
    ''' a line (the screen adds its lines with the array's Load and fills
    ''' them while it is loading) raises the array's Enter with that field, and the screen's own handler selects the
    ''' whole text of that line's field only.
    ''' </summary>
    <Fact>
    Public Sub EnteringALineFieldSelectsItsText()
        Using f As New frmdetailCCAM()
            f.caccam.Load(1)
            f.enChargementDetCCAM = True
            f.caccam(0).Text = "1"
            f.caccam(1).Text = "4"
            f.enChargementDetCCAM = False
            f.caccam(0).SelectionLength = 0
            f.caccam(1).SelectionLength = 0
            GetType(Control).GetMethod("OnEnter", BindingFlags.Instance Or BindingFlags.NonPublic).Invoke(f.caccam(1), {EventArgs.Empty})
            Assert.Equal(1, f.caccam(1).SelectionLength)
            Assert.Equal(0, f.caccam(0).SelectionLength)
        End Using
    End Sub
End Class
