Option Compare Text

''' <summary>
''' The act updates that interface_entree_tarifs names and that no piece of majbaseref holds: their
''' lists of acts, prices and compatibilities are not in the sources, so each one says so and changes
''' nothing in the reference base.
''' </summary>
Partial Module majbaseref
    Public Sub majbase_majCompatibilitePrestations_1_40_11(ByVal selection As Boolean)
        majbase_nonDisponible("compatibilités des prestations 1.40.11")
    End Sub

    Public Sub majbase_maj20180401(ByVal selection As Boolean)
        majbase_nonDisponible("actes au 1er avril 2018")
    End Sub

    Public Sub majbase_maj20180601()
        majbase_nonDisponible("actes au 1er juin 2018")
    End Sub

    Public Sub ajout_actes_teleconsultation()
        majbase_nonDisponible("actes de téléconsultation")
    End Sub

    Public Sub majbase_majFR81()
        majbase_nonDisponible("actes de Mayotte")
    End Sub

    Private Sub majbase_nonDisponible(ByVal miseAJour As String)
        interface_entree_generale_librairie.Log("Mise à jour des " & miseAJour & " : données absentes de cette version, base inchangée")
        MsgBox("Mise à jour des " & miseAJour & " non disponible dans cette version." & vbNewLine & "Nombre d'actes traités : 0")
    End Sub
End Module
