Option Strict Off
Option Explicit On

''' <summary>
''' The program's start module: the main window that the other screens and the library's callbacks
''' reach through fMainForm, and the care sheet's lists that are filled from the library's tables.
''' The library's own helpers (Log, PrepareForSQL, LireParametre…) stay in
''' TransCAM_Library.interface_entree_generale_librairie and TransCAM_Library.Mmain.
''' </summary>
Module Mmain

    ''' <summary>
    ''' The MDI main window. frmMain sets it at the start of its Load, before the library is
    ''' initialised, so the library's callbacks find it.
    ''' </summary>
    Public fMainForm As frmMain

    ''' <summary>
    ''' Fills the care sheet's prescriber list with the prescribers of the base, in the library's
    ''' order, so that an index of the list is an index of the library's prescriber identifiers.
    ''' </summary>
    Public Sub chargerComboPrescripteurs()
        Dim combo As ComboBox = Formsoin.FormSoin_Instance._combosaiprescripteur_1
        combo.Items.Clear()
        For Each nom As String In TransCAM_Library.Interface_entree_cps.getListePrescripteurs()
            combo.Items.Add(nom)
        Next
    End Sub

    ''' <summary>
    ''' Fills the prescriber specialty list (SNCF/RATP sheets) with the specialties' labels.
    ''' </summary>
    Public Sub chargerComboSpecialitePrescripteursSNCF()
        Dim combo As ComboBox = Formsoin.FormSoin_Instance.speciaprescrip
        combo.Items.Clear()
        For Each libelle As String In TransCAM_Library.Interface_entree_cps.getListeSpecialitePrescripteursSNCF()
            combo.Items.Add(libelle)
        Next
    End Sub

    ''' <summary>
    ''' Reloads the care sheet's bank list, after a practitioner is loaded or a bank is added.
    ''' </summary>
    Public Sub chargercombobanques()
        Formsoin.FormSoin_Instance.chargementbanques()
    End Sub

End Module
