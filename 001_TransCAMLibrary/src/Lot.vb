''' <summary>
''' Value-type record of seven String fields and one Integer; assignment copies all eight, and unset
''' Strings stay Nothing.
''' </summary>
Public Structure Lot
        Public nb_lot As String
        Public praticien As String
        Public nb_fse As Integer
        Public etat As String
        Public date_dernier_envoi As String
        Public description_du_traitement As String
        Public sujet_du_message As String
        Public destinataire As String
    End Structure
