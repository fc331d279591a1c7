' Reads the mdb path from the [path] section of an INI file into Text2, then imports colleagues
' from that database. The INI defaults to fisim32.ini on load, and editing Text1 rereads it. Each
' change to Text2 re-checks it, so Command2 starts the import only while Text2 names an existing
' .mdb file.
Option Compare Text
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Imports TransCAM_Library
Public Class frmimpconf
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared fixed-size buffer for GetPrivateProfileString, reset to 250 spaces before each read.
    ''' </summary>
    Dim W As String = Space(250)

    Private Sub Command1_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command1.Click

        Me.Close()

    End Sub

    Private Sub Command2_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Command2.Click
        Dim pbs As Integer

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.WaitCursor
        ' Both buttons stay disabled while the import runs.
        Command1.Enabled = False
        Command2.Enabled = False

        pbs = patient_base.importerConfreres(Me.Text2.Text)

        System.Windows.Forms.Cursor.Current = System.Windows.Forms.Cursors.Default
        Command1.Enabled = True
        Command2.Enabled = True

        MsgBox("Importation terminée." & vbNewLine & pbs & " confrère(s) importé(s)", MsgBoxStyle.Information, "TransCAM")

    End Sub

    Private Sub frmimpconf_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load

        Dim _
            p As Integer

        W = Space(250)
        ' Returns the number of characters copied, so p > 0 means the key was found, and Left(W,
        ' p) drops the padding.
        p = GetPrivateProfileString("path", "mdb", "", W, 250, "fisim32.ini")
        If p > 0 Then
            Me.Text1.Text = "fisim32.ini"
            Me.Text2.Text = Microsoft.VisualBasic.Left(W, p)
        Else
            'pas trouvé
        End If


    End Sub

    Private Sub Text1_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text1.TextChanged
        Dim p As Integer

        W = Space(250)
        ' Runs on every keystroke, so partial file names simply find nothing.
        p = GetPrivateProfileString("path", "mdb", "", W, 250, Me.Text1.Text)
        If p > 0 Then
            Me.Text2.Text = Microsoft.VisualBasic.Left(W, p)
        Else
            'pas trouvé
        End If

    End Sub

    Private Sub Text2_TextChanged(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles Text2.TextChanged

        Command2.Enabled = False
        If Len(Me.Text2.Text) > 10 Then
            If UCase(Microsoft.VisualBasic.Right(Me.Text2.Text, 4)) = ".MDB" Then
                ' Dir returns an empty string when the file does not exist.
                If Dir(Me.Text2.Text) <> "" Then
                    Command2.Enabled = True
                End If

            End If
        End If
    End Sub

End Class
