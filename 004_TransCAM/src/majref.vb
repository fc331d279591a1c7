' Updates the reference table selected by declare32.typemajbaseref. Load places the window from
' the saved ini position, fills in the reference and target database paths, and sets Label3 to a
' description of that table. Command2 checks that both paths point to existing files, then passes
' them, Label3, the table code and specialitepspourmajbaseref to the library update. Codes with no
' description start Timer1, which closes the dialog. Every way of closing runs FormClosed, which
' writes the window position back to the ini file.
Option Compare Text
Option Strict Off
Option Explicit On
Imports Microsoft.VisualBasic.Compatibility
''' <summary>
''' Dialog that updates the reference table chosen by declare32.typemajbaseref and keeps its
''' own position in the ini file.
''' </summary>
Friend Class majref
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Passed unchanged as the last argument of majBasesReference. Nothing in this class assigns
    ''' it, so it stays 0 unless it is set from outside before Command2 runs.
    ''' </summary>
    Public specialitepspourmajbaseref As Short
    ''' <summary>
    ''' Closing still raises FormClosed, so the window position is saved even when no update runs.
    ''' </summary>
    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click
        Me.Close()
    End Sub

    ''' <summary>
    ''' Each failed check closes the dialog instead of letting the user correct the path, so the
    ''' update runs only when all four checks pass.
    ''' </summary>
    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        If Text1.Text = "" Then
            MsgBox("Base de donnée de référence invalide")
            Me.Close()
            Exit Sub
        End If
        ' Dir returns an empty string when no file matches, so a path to a missing file fails the
        ' same way as an empty field.
        If Dir(Text1.Text) = "" Then
            MsgBox("Base de donnée de référence invalide")
            Me.Close()
            Exit Sub
        End If
        If Text2.Text = "" Then
            MsgBox("Base de donnée  invalide")
            Me.Close()
            Exit Sub
        End If
        If Dir(Text2.Text) = "" Then
            MsgBox("Base de donnée  invalide")
            Me.Close()
            Exit Sub
        End If
        ' Label3 is the same control whose text Load set for this table code, and it is handed to
        ' the library together with that code.
        TransCAM_Library.Interface_entree_librairie.majBasesReference(Text1.Text, Text2.Text, Label3, declare32.typemajbaseref, specialitepspourmajbaseref)
        Me.Close()
        ' Resets the cursor before the restart notice, so the message box shows the normal
        ' pointer.
        System.Windows.Forms.Cursor.Current = Cursors.Default
        MsgBox("Vous devez redémarrer TransCAM pour que les modifications soient prises en compte")
        Me.Close()
    End Sub

    Private Sub majref_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        ' The position is stored in twips under the ini section majref and converted to pixels
        ' here. GetPrivateProfileInt returns 1000 when the key is missing.
        Me.Top = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsY(DeclareCS32.GetPrivateProfileInt("majref", "top", 1000, structures_publiques_generales.tcecini)))
        Me.Left = CInt(Teleservices.ImprimanteUtil._TwipsToPixelsX(DeclareCS32.GetPrivateProfileInt("majref", "left", 1000, structures_publiques_generales.tcecini)))
        ' The default reference database is in the ref folder beside the executable.
        Text1.Text = My.Application.Info.DirectoryPath & "\ref\sesam32rf.mdb"
        ' When the program runs from the UNC share tested here, the local path is used instead.
        ' The first nine characters are compared case-insensitively because of Option Compare
        ' Text.
        If Strings.Left(My.Application.Info.DirectoryPath, 9) = "\\NTSERV1" Then Text1.Text = "c:\transcam\ref\sesam32rf.mdb"
        Text2.Text = TransCAM_Library.accesbd32.basefactu
        ' Select Case matches by value, so the unsorted order of the cases (17 before 15, 18 after
        ' 20) has no effect.
        Select Case declare32.typemajbaseref
            Case 0
                Label3.Text = "Mettre à jour la table : organismes destinataires"
            Case 1
                Label3.Text = "Mettre à jour la table : Codes prestations"
            Case 2
                Label3.Text = "Mettre à jour la table : Compatibilités Codes prestations"
            Case 3
                Label3.Text = "Mettre à jour la table : Validité bénéficiaire prestations"
            Case 4
                Label3.Text = "Mettre à jour la table : Nécessité d'une entente préalable"
            Case 5
                Label3.Text = "Mettre à jour la table : Taux de remboursement SS"
            Case 12
                Label3.Text = "Mettre à jour la table : Tarifs SS"
            Case 13
                Label3.Text = "Mettre à jour la table : Tarifs Personnels"
            Case 17
                Label3.Text = "Mettre à jour la table : Mutuelles et complémentaires"
            Case 15
                Label3.Text = "Mettre à jour la table : Types de destinataires"
            Case 19
                Label3.Text = "Mettre à jour la table : 2 annexe 0"
            Case 20
                Label3.Text = "Mettre à jour la table : Correspondances mutuelles"
            Case 18
                Label3.Text = "Mettre à jour la table : Gestion accidents"
            Case 21
                Label3.Text = "Mettre à jour la table : Regroupements mutuelles"
            Case 23
                Label3.Text = "Mettre à jour la table : Régimes et centres de service"
            ' Codes 6–11, 14, 16, 22 and anything above 23 have no table, so the timer closes the
            ' dialog just after Load finishes.
            Case Else
                Timer1.Enabled = True
        End Select
    End Sub

    ''' <summary>
    ''' Only a Normal window is saved, so a minimized or maximized state never overwrites the stored
    ''' coordinates. The values are converted back to twips to match what Load reads.
    ''' </summary>
    Private Sub majref_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles Me.FormClosed
        Dim curkey As String
        Dim curcle As Object
        If Me.WindowState = System.Windows.Forms.FormWindowState.Normal Then
            ' Str puts a leading space before positive numbers, and Trim removes it before the
            ' value is written to the ini file.
            curkey = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsY(Me.Top)))
            curcle = DeclareCS32.WritePrivateProfileString("majref", "top", curkey, structures_publiques_generales.tcecini)
            curkey = Trim(Str(Teleservices.ImprimanteUtil._PixelsToTwipsX(Me.Left)))
            curcle = DeclareCS32.WritePrivateProfileString("majref", "left", curkey, structures_publiques_generales.tcecini)
        End If
    End Sub
    Private Sub Timer1_Tick(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Timer1.Tick
        ' Disabling the timer first makes the tick fire only once.
        Timer1.Enabled = False
        Me.Close()
    End Sub
End Class
