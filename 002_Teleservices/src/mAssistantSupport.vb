''' <summary>
''' The support contract of this installation, as the publisher's support server gives it: the
''' contract number, the Ag2035 user it is held under, the renewal amount and the end of the paid
''' period. The main window colours its support item from it and offers the renewal (the Stripe
''' checkout of prolongationAssistanceAdresse). That server is not here and nothing fetches the
''' contract: maCorrespondance stays Nothing, so no contract is shown and no renewal offered.
''' </summary>
Public Module mAssistantSupport

    Public Class correspondanceContrat
        Public idcontrat As String
        Public utilisateurAG2035 As String
        ''' <summary>The renewal amount in euros, as text ("149,90").</summary>
        Public montant As String
        ''' <summary>The last day of the paid period, as text that CDate reads.</summary>
        Public finPeriode As String
    End Class

    Public maCorrespondance As correspondanceContrat

End Module
