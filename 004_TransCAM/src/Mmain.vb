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
    ''' The payment terminal link that mnuCB drives (iModeCB, which the library sets from the ini's
    ''' general/lienascomcb): none, or the TC_AscCB program; mnuCB does nothing for modeCBSes.
    ''' </summary>
    Public Enum CtModeCB
        modeCBAucun = 0
        modeCBAsc = 1
        modeCBSes = 2
    End Enum

    ''' <summary>
    ''' The MDI main window. frmMain sets it at the start of its Load, before the library is
    ''' initialised, so the library's callbacks find it.
    ''' </summary>
    Public fMainForm As frmMain

    ' The program's folder (App.Path), where its working files go (the draft list's repdbk.tmp).
    Public ReadOnly Net_Path As String = My.Application.Info.DirectoryPath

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

    ''' <summary>
    ''' The prices (prixprest) of an act valid at a date, for the specialty, zone and convention of
    ''' the current practitioner's situation (any specialty with toutesSpecialites); newest first.
    ''' </summary>
    Public Function getRecordsetTarifSecu(ByVal dateReference As Date, ByVal acte As String, ByVal toutesSpecialites As Boolean) As DAO.Recordset
        Dim qdf As DAO.QueryDef = bdd.CreateQueryDef("", "PARAMETERS pprest Text ( 255 ), pspecia Long, pzone Long, pconv Long, pdate DateTime; select * from prixprest" & posteuro &
            " where prestation=[pprest] and zonetarif=[pzone] and convention=[pconv] and debutvalid<=[pdate] and finvalid>=[pdate]" & IIf(toutesSpecialites, "", " and specia=[pspecia]") & " order by debutvalid desc")
        qdf.Parameters("pprest").Value = acte
        qdf.Parameters("pspecia").Value = Val(situcps(situec).Fields(13))
        qdf.Parameters("pzone").Value = Val(situcps(situec).Fields(14))
        qdf.Parameters("pconv").Value = Val(situcps(situec).Fields(12))
        qdf.Parameters("pdate").Value = dateReference
        Return qdf.OpenRecordset(DAO.RecordsetTypeEnum.dbOpenSnapshot)
    End Function

End Module
