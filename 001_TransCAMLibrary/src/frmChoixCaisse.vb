''' <summary>
''' Dialog that asks for the three-digit health insurance fund number. The caller can preset caisse
''' before showing the form and read it back after the form closes. The OK button validates the
''' input, stores the number in caisse, and writes the overseas tariff flags to the tcecini settings
''' file through WritePrivateProfileString.
''' </summary>
Public Class frmChoixCaisse

    ''' <summary>
    ''' Shown in the text box on load. It is replaced only after OK passes validation, so closing
    ''' the form any other way keeps the preset value.
    ''' </summary>
    Public caisse As String

    Private Sub frmChoixCaisse_Load(sender As Object, e As EventArgs) Handles MyBase.Load


        TextBox1.Text = caisse
        Label1.Text = "Pour continuer, " & nomApplication & " a besoin de votre numéro de Caisse Primaire d'Assurance Maladie." & vbNewLine & vbNewLine &
            "Ce numéro sera stocké dans vos paramètres et vous pourrez le modifier par la suite à l'aide de l'écran d'options de " & nomApplication

    End Sub

    Private Sub TextBox1_TextChanged(sender As Object, e As EventArgs) Handles TextBox1.TextChanged
        ' Entering exactly 971 ticks the overseas box. No other value unticks it.
        If TextBox1.Text.Length = 3 AndAlso IsNumeric(TextBox1.Text) AndAlso CDbl(TextBox1.Text) = 971 Then
            CheckBoxOM.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Enter submits only when at least three characters are present. Backspace always passes. Any
    ''' other key is dropped if it is not a digit or if three characters are already there.
    ''' Replacing the character with Chr(0) and setting Handled stops it reaching the box.
    ''' </summary>
    Private Sub TextBox1_KeyPress(eventSender As Object, eventArgs As KeyPressEventArgs) Handles TextBox1.KeyPress
        Dim KeyAscii As Short = Asc(eventArgs.KeyChar)
        If KeyAscii = 13I Then
            If Len(TextBox1.Text) < 3 Then Exit Sub
            btOK_Click(btOK, New System.EventArgs())
        ElseIf KeyAscii <> 8I Then
            If Len(TextBox1.Text) > 2 Or KeyAscii < Asc("0") Or KeyAscii > Asc("9") Then
                KeyAscii = 0I
            End If
        End If
        eventArgs.KeyChar = Chr(KeyAscii)
        If KeyAscii = 0 Then
            eventArgs.Handled = True
        End If
    End Sub

    Private Sub btOK_Click(sender As Object, e As EventArgs) Handles btOK.Click

        If Not IsNumeric(TextBox1.Text) Then
            MsgBox("La caisse doit etre un nombre")
            Exit Sub
        End If
        If TextBox1.Text.Length < 3 Then
            MsgBox("La caisse doit etre un nombre de 3 chiffres")
            Exit Sub
        End If
        ' When the overseas box is ticked, a region must be chosen.
        If CheckBoxOM.Checked AndAlso ComboOM.SelectedIndex = -1 Then
            MsgBox("Tarifs Outre-mer : choisissez un tarif dans la liste")
            Exit Sub
        End If

        caisse = TextBox1.Text

        ' The three region keys are first reset to 0, so only the selected one ends up at 1. Index
        ' 0 is Antilles, 1 is Guyane/Réunion and 2 is Mayotte. When the box is unticked, only
        ' TarifOM is written and the region keys keep their old values.
        If CheckBoxOM.Checked Then
            Call WritePrivateProfileString("general", "TarifOM", "1", tcecini)
            Call WritePrivateProfileString("general", "tarifantilles", "0", tcecini)
            Call WritePrivateProfileString("general", "tarifguyanereunion", "0", tcecini)
            Call WritePrivateProfileString("general", "tarifmayotte", "0", tcecini)
            If ComboOM.SelectedIndex = 0 Then
                Call WritePrivateProfileString("general", "tarifantilles", "1", tcecini)
            ElseIf ComboOM.SelectedIndex = 1 Then
                Call WritePrivateProfileString("general", "tarifguyanereunion", "1", tcecini)
            ElseIf ComboOM.SelectedIndex = 2 Then
                Call WritePrivateProfileString("general", "tarifmayotte", "1", tcecini)
            End If
        Else
            Call WritePrivateProfileString("general", "TarifOM", "0", tcecini)
        End If

        Me.Close()

    End Sub
End Class
