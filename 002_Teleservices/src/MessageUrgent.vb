''' <summary>
''' Shows a message in a borderless, centered modal dialog with a WebBrowser: the constructor runs
''' the text through the ServiceCommon decoding helper, wraps each bracketed [http...] span in a
''' link and turns CRLF into &lt;br/&gt;. After the first navigation, which loads the message, every
''' navigation is cancelled and absolute http/https URLs are handed to the shell instead.
''' _MessageUrgent creates, shows and disposes the form in one call.
''' </summary>
Public Class MessageUrgent


    Dim debut As Boolean = True

    Sub New(ByVal texte As String)
        ' This call is required by the designer.
        InitializeComponent()
        texte = ServiceCommon.DecodeQuotedPrintablesWithEncodingSimple(System.Text.Encoding.UTF8, texte, "Q")

        Dim i As Integer

        i = 0
        While i >= 0
            Dim texte2 As String = texte.Substring(i)
            i = texte.IndexOf("[http", i)
            If i >= 0 Then
                Dim j As Integer = texte.IndexOf("]", i)
                If j < 0 Then Exit While
                Dim lien As String = texte.Substring(i, j + 1 - i)
                Dim lien2 As String = "<a href=""" & lien.Substring(1, lien.Length - 2) & """>" & lien & "</a>"
                texte = texte.Remove(i, lien.Length)
                texte = texte.Insert(i, lien2)
                ' Resume past the inserted anchor, which lengthened the text by lien2.Length -
                ' lien.Length, so the new href is not matched again.
                i = j + 1 + lien2.Length - lien.Length
            End If

        End While

        _WebBrowser_0.DocumentText = texte.Replace(vbCrLf, "<br/>")
        FormBorderStyle = Windows.Forms.FormBorderStyle.None
        StartPosition = FormStartPosition.CenterScreen

    End Sub


    Private Sub _WebBrowser_0_Navigating(sender As Object, e As WebBrowserNavigatingEventArgs) Handles _WebBrowser_0.Navigating

        ' Assigning DocumentText raises this first event, and letting it through is what displays
        ' the message.
        If debut Then
            debut = False
            Exit Sub
        End If

        e.Cancel = True
        If e.Url Is Nothing OrElse Not e.Url.IsAbsoluteUri Then Exit Sub
        If Not String.Equals(e.Url.Scheme, Uri.UriSchemeHttp, StringComparison.OrdinalIgnoreCase) AndAlso
           Not String.Equals(e.Url.Scheme, Uri.UriSchemeHttps, StringComparison.OrdinalIgnoreCase) Then
            Exit Sub
        End If
        Dim url As String = e.Url.AbsoluteUri

        Try
            Dim myProcess As System.Diagnostics.Process = New System.Diagnostics.Process()
            myProcess.StartInfo.FileName = url
            myProcess.StartInfo.WindowStyle = System.Diagnostics.ProcessWindowStyle.Normal
            myProcess.Start()
            myProcess.Close()
        Catch
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Impossible de lancer " & url, PopupErreurType.ERREUR, "")
            Exit Sub
        End Try

    End Sub

    Public Shared Function _MessageUrgent(texte As String) As Boolean
        Dim frm As New MessageUrgent(texte)
        frm.ShowDialog()
        frm.Close()
        frm.Dispose()

        Return True
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Me.Close()
    End Sub


End Class
