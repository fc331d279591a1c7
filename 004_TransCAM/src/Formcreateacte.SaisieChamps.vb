' Event handlers for the form's text boxes. Each TextChanged handler raises a shared change flag,
' but only while enchargement is False, so text set while that flag is True is not recorded as an
' edit. Most text boxes use modifie, while Text15 uses modifien. Each KeyPress handler first sends
' the keystroke through SPrest.conv_keyascii, then replaces the box's whole text with what
' Strfse.trtpmdate returns. Text6 works differently: its TextChanged reformats its own text
' through Mmain.trtdatechange and colours it by whether the result parses as a date.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Friend Class Formcreateacte
    Inherits System.Windows.Forms.Form
    Private Sub Text10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text10.TextChanged
        ' The flag is only ever set to True here, never cleared, so one edit keeps modifie True
        ' until other code resets it.
        If enchargement = False Then modifie = True
    End Sub

    Private Sub Text11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text11.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text11.KeyPress
        ' conv_keyascii receives the event args before trtpmdate reads them, so any change it
        ' makes to the key is what trtpmdate sees. Swapping the two calls would feed trtpmdate the
        ' raw key.
        SPrest.conv_keyascii(eventArgs)
        ' eventSender is typed Object, so .text is resolved by late binding, which Option Strict
        ' Off permits. The returned string overwrites the box, which in turn raises that box's
        ' TextChanged.
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text12.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text12_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text12.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub

    Private Sub Text13_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text13.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text13_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text13.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text14_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text14.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text14_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text14.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub

    Private Sub Text15_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text15.TextChanged
        ' Text15 sets modifien, a different flag from the one every other handler here uses, so
        ' code that tests only modifie does not see edits made in Text15.
        If enchargement = False Then modifien = True
    End Sub
    ''' <summary>
    ''' Text3 has a KeyPress handler but no TextChanged handler here, so typing in it goes through
    ''' trtpmdate without raising either change flag.
    ''' </summary>
    Private Sub Text3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text3.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text4.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text5.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text5.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text6.TextChanged
        ' Assigning Text from inside its own TextChanged handler raises TextChanged again when the
        ' new value differs, so the handler re-enters with the reformatted text. Unlike the other
        ' boxes, Text6 ignores enchargement and never sets modifie.
        Text6.Text = Mmain.trtdatechange(Text6)
        ' IsDate follows the current culture. For example, a value that parses in one regional
        ' format may fail in another and turn red.
        If IsDate(Text6.Text) Then
            ' FromOle reads &H80000008 as an OLE system-colour reference rather than a literal RGB
            ' value.
            Text6.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008I)
        Else
            ' OLE colours are stored as BGR, so &HFF is pure red. Text that does not parse as a
            ' date is shown in red.
            Text6.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
        End If
    End Sub

    ''' <summary>
    ''' Text6 takes the same keystroke filtering as the other date-style boxes before its
    ''' TextChanged reformatting runs.
    ''' </summary>
    Private Sub Text6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text6.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text7.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text7.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text8.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text8.KeyPress
        SPrest.conv_keyascii(eventArgs)
        eventSender.text = Strfse.trtpmdate(eventSender, eventArgs)
    End Sub
    Private Sub Text9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text9.TextChanged
        If enchargement = False Then modifie = True
    End Sub
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged

    End Sub

    Private Sub Text2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text2.TextChanged

    End Sub
	
End Class
