Public Class TimedMessageBox
    WithEvents time As Timer
    Dim totalTimeMS As Integer = 0
    Dim maxTimeMs As Integer
    Public result As resEnum
    Enum resEnum
        Oui
        Non
    End Enum
    ''' <summary>
    ''' Affiche une boite de boite de dialogue modale avec un choix Oui/Non. Le timeout ferme la boite de dialogue et renvoie la valeur par défaut, qui est aussi le bouton qui possède le focus.
    ''' </summary>
    ''' <param name="title">Chaine de caractère correspondant au titre de la boite de dialogue</param>
    ''' <param name="texte">Chaine de caractère correspondant au texte de la boite de dialogue.</param>
    ''' <param name="tempsMs">Durée en millisecondes avant la fermeture de la boite de dialogue (Renvoie la valeur par défaut défini par defaultResult)</param>
    ''' <param name="defaultResult">Valeur à renvoyer par défaut (et bouton par défaut avec le focus)</param>
    ''' <param name="backColor">Optionnel - Couleur de fond de la boite de dialogue</param>
    Public Sub New(title As String, texte As String, tempsMs As Integer, defaultResult As resEnum, Optional backColor As Drawing.color = Nothing)
        Me.InitializeComponent()
        ' Nothing here is Color.Empty, which keeps the designer colour.
        If (Not (backColor = Nothing)) Then
            Me.TextBox1.BackColor = backColor
        End If
        ' title must not be Nothing; an empty title falls back to nomApplication.
        If title.Length = 0 Then
            Me.text = nomApplication
        Else
            Me.text = title
        End If
        TextBox1.Text = texte
        Me.maxTimeMs = tempsMs
        Me.result = defaultResult
        Me.time = New Timer
        ' Must stay equal to the 1000 added on each tick.
        time.Interval = 1000
        Me.time.Start()
    End Sub

    Private Sub btOui_Click(sender As Object, e As EventArgs) Handles btOui.Click
        Me.result = resEnum.Oui
        Me.time.Stop()
        Me.Close()
    End Sub

    Private Sub btNon_Click(sender As Object, e As EventArgs) Handles btNon.Click
        Me.result = resEnum.Non
        Me.time.Stop()
        Me.Close()
    End Sub

    Private Sub TimedMessageBox_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        Me.time.Stop()
    End Sub

    Private Sub time_Tick(sender As Object, e As EventArgs) Handles time.Tick
        totalTimeMS += 1000
        ' Strictly greater, so a tempsMs of 5000 closes on the sixth tick, about 6 s, after
        ' showing 4 down to 0; result keeps the default.
        If Me.totalTimeMS > Me.maxTimeMs Then
            Me.time.Stop()
            Me.Close()
            Return
        End If
        ' CInt rounds halves to even, so 2500 ms left shows 2.
        Dim tempsAffichage As Integer = CInt((Me.maxTimeMs - Me.totalTimeMS) / 1000)
        ' Only the default button shows the countdown, because result holds the default until a
        ' click.
        If result = resEnum.Non Then
            Me.btNon.Text = "Non" & " (" & CStr(tempsAffichage) & ")"
        Else
            Me.btOui.Text = "Oui" & " (" & CStr(tempsAffichage) & ")"
        End If
    End Sub

    Public Shared Function afficher(title As String, texte As String, tempsMs As Integer, defaultResult As resEnum, Optional backColor As Drawing.color = Nothing) As resEnum
        Using messageBox As New Teleservices.TimedMessageBox(title, texte, tempsMs, defaultResult, backColor)
            messageBox.ShowDialog()
            Return messageBox.result
        End Using
    End Function
End Class
