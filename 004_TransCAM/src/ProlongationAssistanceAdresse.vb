' Pre-fills a form from a Stripe customer, lets the user edit the details, then writes them back
' to Stripe and opens a browser checkout page for the renewal amount. customerId must be set
' before the form loads, because Load fetches that customer and the pay button updates it. The
' stored name follows an upper-case surname, lower-case first name pattern, which updateCustomer
' writes and Load splits back apart. Amount, contract id and user come from maCorrespondance.
Imports Stripe
Imports Teleservices.mAssistantSupport
Public Class prolongationAssistanceAdresse

    Public customerId As String
    Dim frmWeb As New frmWebPS

    Public Sub updateCustomer()
        ' The key is set on the static configuration, so it applies to every Stripe service
        ' created afterwards in the process.
        StripeConfiguration.ApiKey = "<STRIPE_API_KEY>"

        Dim service = New CustomerService()
        Dim updateOptions = New CustomerUpdateOptions()

        ' For example "Dupont" and "Jean" become "DUPONT jean", which Load splits back into tbNom
        ' "DUPONT" and tbPrenom "jean".
        updateOptions.Name = tbNom.Text.ToUpper & " " & tbPrenom.Text.ToLower
        updateOptions.Address = New AddressOptions
        updateOptions.Address.Line1 = tbRue.Text
        updateOptions.Address.Line2 = tbComplement.Text
        updateOptions.Address.City = tbVille.Text
        updateOptions.Address.PostalCode = tbCp.Text

        ' Spaces are stripped, so "06 12 34" is stored as "061234".
        updateOptions.Phone = tbTel.Text.Replace(" ", "")

        updateOptions.PreferredLocales = New List(Of String)
        updateOptions.PreferredLocales.Add("fr")

        Dim customer = service.Update(customerId, updateOptions)
    End Sub

    Sub payerOld()

    End Sub

    Private Sub btPayer_Click(sender As Object, e As EventArgs) Handles btPayer.Click
        updateCustomer()
        ' The customer is updated first so Stripe holds the edited details before checkout. The
        ' amount is sent in cents (montant 12.5 gives 1250), the text values are URL-escaped, and
        ' a Nothing customerId is sent as an empty value.
        Dim parameter = "amount=" & Math.Round(CDbl(maCorrespondance.montant) * 100) & "&description=" & Uri.EscapeDataString("Ass Renouv " & maCorrespondance.idcontrat & " " & maCorrespondance.utilisateurAG2035) & "&customerId=" & Uri.EscapeDataString(If(customerId, ""))

        Try

            Dim myProcess As Process
            myProcess = New Process()
            ' A URL given as the file name is opened by the shell in the default browser.
            myProcess.StartInfo.FileName = "https://www.payment.example/TestStripe2/TestCheckout/index.html?" & parameter
            myProcess.StartInfo.Arguments = ""
            myProcess.EnableRaisingEvents = False
            If Not (myProcess.Start()) Then
            End If

        Catch exc As Exception

        End Try

    End Sub

    ''' <summary>
    ''' Strings with no letters, including the empty string, count as upper case.
    ''' </summary>
    Public Function IsUpper(ByVal value As String) As Boolean
        ' Consider string to be uppercase if it has no lowercase letters.
        For i As Integer = 0 To value.Length - 1
            If Char.IsLower(value(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Public Function IsLower(ByVal value As String) As Boolean
        ' Consider string to be lowercase if it has no uppercase letters.
        For i As Integer = 0 To value.Length - 1
            If Char.IsUpper(value(i)) Then
                Return False
            End If
        Next
        Return True
    End Function

    Private Sub prolongationAssistanceAdresse_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim service = New CustomerService()
        Dim customer = service.Get(customerId)

        If customer.Name IsNot Nothing Then
            ' Leading words with no lower-case letters go to tbNom. The loop exits at the first
            ' word that has one, leaving i on that word. If every word qualifies, i ends at
            ' words.Length and no first name is filled.
            Dim words As String() = customer.Name.Split(" "c)
            Dim i As Integer = 0

            For i = 0 To words.Length - 1
                If (IsUpper(words(i)) = True) Then
                    If (i = 0) Then
                        tbNom.Text = words(i)
                    Else
                        tbNom.Text = tbNom.Text & " " & words(i)
                    End If
                Else
                    Exit For
                End If
            Next

            ' Utilisation d une boucle For.
            If (i < words.Length) Then
                ' Every remaining word from i onward is joined with spaces into tbPrenom.
                For j = i To words.Length - 1
                    If (tbPrenom.Text.Length = 0) Then
                        tbPrenom.Text = words(j)
                    Else
                        tbPrenom.Text = tbPrenom.Text & " " & words(j)
                    End If
                Next
            End If

        Else
            tbNom.Text = ""
            tbPrenom.Text = ""
        End If
        ' Missing address or phone data clears the matching boxes.
        If customer.Address IsNot Nothing Then
            tbRue.Text = customer.Address.Line1
            tbComplement.Text = customer.Address.Line2
            tbVille.Text = customer.Address.City
            tbCp.Text = customer.Address.PostalCode
        Else
            tbRue.Text = ""
            tbComplement.Text = ""
            tbVille.Text = ""
            tbCp.Text = ""
        End If

        If customer.Phone IsNot Nothing Then
            tbTel.Text = customer.Phone
        Else
            tbTel.Text = ""
        End If

        lblMontant.Text = maCorrespondance.montant & "€"
    End Sub
End Class
