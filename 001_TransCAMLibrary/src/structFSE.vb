''' <summary>
''' Value-type record of seven String fields; assignment copies each field, and any field not set
''' stays Nothing.
''' </summary>
Public Structure structFSE
            Public facture As String
            Public noLot As String
            Public praticien As String
            Public patient As String
            Public noSS As String
            Public dateFS As String
            ' pour savoir si rapproché 
            Public mode_etat As String
        End Structure
