''' <summary>
''' The wait window: the library and the transmissions show their progress in Labattente while
''' they work (Interface_pour_library_transCAM_entree.montrerMessageAttente and
''' afficherMessageAttente, SignFSE, OutBox).
''' </summary>
Friend Class Formattente
End Class
