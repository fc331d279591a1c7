Imports TransCAM_Library.interface_entree_generale_librairie
Imports TransCAM_Library.Strfse
Imports TransCAM_Library.Interface_entree_librairie
Partial Friend Class Formcreateacte
	Inherits System.Windows.Forms.Form

	''' <summary>
	''' WithEvents is what lets the Handles clauses on Text6_KeyPress and Text6_TextChanged attach
	''' to this box. Without it, neither handler would run.
	''' </summary>
	Public WithEvents Text6 As System.Windows.Forms.TextBox
	
	''' <summary>
	''' Each TextChanged handler below that sets a flag follows the same rule. While enchargement is
	''' True, changes to the text are ignored. Any other change sets modifie. No handler here ever
	''' sets modifie back to False.
	''' </summary>
	Private Sub Text10_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text10.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	Private Sub Text11_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text11.KeyPress
		' conv_keyascii gets eventArgs before trtpmdate, so trtpmdate sees the key as
		' conv_keyascii left it.
		conv_keyascii(eventArgs)
		' eventSender is Object, so .text is late-bound and needs Option Strict Off. The
		' assignment raises Text11_TextChanged, which marks the record modified.
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text11_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text11.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	''' <summary>
	''' This uses the same key pipeline as Text11. conv_keyascii runs first, then trtpmdate. The
	''' late-bound assignment raises Text12_TextChanged, which sets modifie.
	''' </summary>
	Private Sub Text12_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text12.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text12_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text12.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	''' <summary>
	''' This uses the same pipeline. Any text that trtpmdate writes back goes through
	''' Text13_TextChanged and sets modifie.
	''' </summary>
	Private Sub Text13_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text13.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text13_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text13.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	Private Sub Text14_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text14.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text14_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text14.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	''' <summary>
	''' Unlike its neighbours, this handler sets modifien rather than modifie. Edits in Text15
	''' therefore mark that separate flag, and modifie is left as it was.
	''' </summary>
	Private Sub Text15_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text15.TextChanged
		If enchargement = False Then
			modifien = True
		End If
	End Sub
	
	''' <summary>
	''' Text3 gets the same conv_keyascii and trtpmdate treatment as the other date-style boxes. Its
	''' reformatted text reaches whatever TextChanged handling Text3 has.
	''' </summary>
	Private Sub Text3_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text3.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text4_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text4.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text4_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text4.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	Private Sub Text5_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text5.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text5_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text5.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	''' <summary>
	''' Here the text that trtpmdate writes back raises Text6_TextChanged. That handler reformats
	''' and recolours the box instead of setting modifie.
	''' </summary>
	Private Sub Text6_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text6.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	''' <summary>
	''' This handler never checks enchargement and never touches modifie. It runs both for loaded
	''' values and for typing, and its only effects are the reformat and the colour.
	''' </summary>
	Private Sub Text6_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text6.TextChanged
		' Writing Text inside its own TextChanged handler raises the event again whenever the
		' value differs. trtdatechange must return an already formatted value unchanged, or this
		' loops.
		Text6.Text = trtdatechange(Text6)
		' IsDate parses with the current culture. Empty or partly typed text gives False, so the
		' box turns red until trtdatechange yields a parsable date. Once the text parses, the box
		' goes back to the system text colour.
		If IsDate(Text6.Text) Then
			' An OLE colour with the high bit set names a system colour. Index 8 is the window
			' text colour.
			Text6.ForeColor = System.Drawing.ColorTranslator.FromOle(&H80000008)
		Else
			' OLE colours are stored as BGR, so &HFF is pure red.
			Text6.ForeColor = System.Drawing.ColorTranslator.FromOle(&HFF)
		End If
	End Sub
	
	''' <summary>
	''' This uses the same pipeline as the other KeyPress handlers. The write-back raises
	''' Text7_TextChanged, which sets modifie unless enchargement is True.
	''' </summary>
	Private Sub Text7_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text7.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text7_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text7.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	Private Sub Text8_KeyPress(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.KeyPressEventArgs) Handles Text8.KeyPress
		conv_keyascii(eventArgs)
		eventSender.text = trtpmdate(eventSender, eventArgs)
	End Sub
	
	Private Sub Text8_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text8.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
	
	''' <summary>
	''' Text9 only has this change tracking here. Typed keys reach it without any conv_keyascii or
	''' trtpmdate step in this class.
	''' </summary>
	Private Sub Text9_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text9.TextChanged
		If enchargement = False Then
			modifie = True
		End If
	End Sub
    ''' <summary>
    ''' This handler is empty, so changes to Text1 set no flag through it.
    ''' </summary>
    Private Sub Text1_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text1.TextChanged

    End Sub

    ''' <summary>
    ''' This handler is empty, so changes to Text2 set no flag through it.
    ''' </summary>
    Private Sub Text2_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Text2.TextChanged

    End Sub
End Class
