Option Explicit On

Partial Module Transmit

#Region "Dossier Médecin"

    ''' <summary>
    ''' Values are explicit Integers, so reordering the members leaves each number unchanged.
    ''' </summary>
    Public Enum eBAL As Integer

        ''' <summary>
        ''' Zero, so an unassigned eBAL variable holds racine_.
        ''' </summary>
        racine_ = 0

        racine_medecin = 1   ' - le dossier médecin à exporter
        in_ = 2          '   - le fichier .xml envoyé par MELDEREN au "CAM"
        out_ = 3           '   - le zip CCNo à envoyer a MELDEREN
        err_ = 4            '   - le dossier pour les fichiers non envoyés
        conv_ = 5        '   - le dossier de sauvegarde des fichiers convertis par Ghostscript
        div_ = 6      '      - le dossier d'archivage

    End Enum

#End Region

End Module
