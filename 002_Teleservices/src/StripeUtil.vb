''' <summary>
''' Turns an amount and a reason into a payment-page link for one patient. It reads the patient row
''' from the DAO database and uses the telsup4 field as the e-mail. It then reuses the first Stripe
''' customer with that e-mail that has metadata, or creates one, and overwrites that customer's
''' name, address, phone and preferred locale from the row. The link carries the amount in cents,
''' the reason and the customer id. An empty or non-numeric amount, or a patient without e-mail,
''' gives an empty string, and the missing e-mail case also shows a message box.
''' </summary>
Public Module StripeUtil
    Public Function genererLien(ByRef BaseIxranix As DAO.Database, idClientCourant As Integer, montant As String, raison As String) As String
        If montant.Length = 0 Then
            Return ""
        End If
        If Not IsNumeric(montant) Then
            Return ""
        End If
        ' The key is set on the global Stripe configuration, so it applies to every Stripe service
        ' created afterwards in the process.
        Stripe.StripeConfiguration.ApiKey = "YOUR_STRIPE_API_KEY"

        Dim patient = BaseIxranix.OpenRecordset("SELECT * FROM patient WHERE identifiant = " & idClientCourant)
        Dim email = ""
        If Not patient.EOF Then
            email = videsinull(patient.Fields("telsup4"))
        End If

        If email.Length = 0 Then
            MsgBox("Veuillez d'abord rentrez une adresse mail au client ou rechercher le client")
            Return ""
        End If
        Dim customerListOptions = New Stripe.CustomerListOptions()
        customerListOptions.Email = email
        ' Only the first three customers with this e-mail are looked at, and those without
        ' metadata are ignored, so if none of the three has metadata a new customer is created.
        customerListOptions.Limit = 3

        Dim customerService = New Stripe.CustomerService()
        Dim customerList = customerService.List(customerListOptions)
        Dim readCustomer As Boolean = False
        Dim hasCustomer As Boolean = False
        Dim customerStripeId As String = ""
        For Each customer In customerList
            If customer.Metadata.Count > 0 Then

                hasCustomer = True
                Dim sourceId As String
                If customer.Sources.Data.Count = 0 Then
                Else
                    sourceId = customer.Sources.Data(0).Id
                End If
                customerStripeId = customer.Id
                Exit For
            End If

        Next
        If readCustomer Then
            teleservices_librairie.afficherPopUp("Mot de passe incorrect", PopupErreurType.Popup_erreur_affiche_ok, "")
            Return ""
        End If
        If Not hasCustomer Then
            Dim o = New Stripe.CustomerCreateOptions()
            o.Description = idClientCourant
            o.Email = email
            customerStripeId = New Stripe.CustomerService().Create(o).Id
            hasCustomer = True
        End If

        Dim customerUpdateOptions = New Stripe.CustomerUpdateOptions()
        ' The patient row exists here, since a missing row leaves the e-mail empty and returns
        ' earlier.
        customerUpdateOptions.Name = patient.Fields("nom").Value.ToUpper & " " & patient.Fields("prenom").Value.ToLower
        customerUpdateOptions.Address = New Stripe.AddressOptions
        customerUpdateOptions.Address.Line1 = patient.Fields("adresse").Value

        customerUpdateOptions.Address.Line2 = ""
        customerUpdateOptions.Address.City = patient.Fields("ville").Value
        customerUpdateOptions.Address.PostalCode = patient.Fields("cp").Value
        customerUpdateOptions.Phone = patient.Fields("telp").Value.Replace(" ", "")
        customerUpdateOptions.PreferredLocales = New List(Of String)
        customerUpdateOptions.PreferredLocales.Add("fr")
        customerService.Update(customerStripeId, customerUpdateOptions)

        raison = raison.Replace(" ", "%20")
        ' The amount is converted to cents with rounding, so "12.34" gives 1234 even when the
        ' product is not exact; IsNumeric and CDbl follow the current culture's decimal separator.
        ' Only spaces in the reason are escaped.
        Dim parametres = "amount=" & Math.Round(CDbl(montant) * 100) & "&description=" & raison & "&customerId=" & customerStripeId
        Dim result As String = "https://www.payments.example/TestStripe2/TestCheckout/index.html?" & parametres
        patient.Close()
        patient = Nothing
        Return result
    End Function
End Module
