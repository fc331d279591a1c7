Option Compare Text

Public Module structures_publiques_generalesVB

    Public dbOptions As Object
    Public g_WS As DAO.Workspace = Nothing 'Initialise dans ChargerOpenDataBase de Open_base_de_donnee
    Public db_Loinc As DAO.Database = Nothing
    Public rsPraticien As DAO.Recordset
    Public NomCompletBaseLoinc As String
    Public controleorigine As Control
    ' version de démonstration : la déclaration de médecin traitant n'est ouverte qu'aux praticiens de test
    Public G_modedemonstration As Boolean

    ''' <summary>
    ''' These interface references start as Nothing and must be assigned before any code calls
    ''' through them.
    ''' </summary>
    Public teleservices_dossier_patient As Teleservices_interface_dossier_patient = Nothing
    Public teleservices_lib_dmp As Teleservice_interface_acces_dmp
    Public teleservices_librairie As Teleservices_interface = Nothing


    ''' <summary>
    ''' Loads the type table on first use into the shared structures_publiques_generales.typesDoc
    ''' and keeps it for later calls; the search is linear, skips Nothing entries and returns
    ''' Nothing for an unknown code.
    ''' </summary>
    Public Function getTypeDocFromCode(codeDoc As String) As DMPLibrary.VIHF.Role
        If structures_publiques_generales.typesDoc Is Nothing Then
            structures_publiques_generales.typesDoc = DMPLibrary.Tools.Tables.chargerTable("JDV_J66-TypeCode-DMP.xml")
        End If
        For i = 0 To structures_publiques_generales.typesDoc.Length - 1
            If structures_publiques_generales.typesDoc(i) IsNot Nothing AndAlso structures_publiques_generales.typesDoc(i).code = codeDoc Then
                Return structures_publiques_generales.typesDoc(i)
            End If
        Next
        Return Nothing
    End Function

    ''' <summary>
    ''' Displays a document by starting a process with the file as its name. In-memory content is
    ''' first written to "Fic" plus the extension of its type under the temp folder of the
    ''' application resources; otherwise the original file name is used.
    ''' </summary>
    Public Sub afficheCDABasique(ByRef cda As DMPLibrary.Tools.CDAReader.CDAFile, nomFicOri As String)
        Dim file As String
        If cda.contenuFichier Is Nothing Then
            file = nomFicOri
        Else
            ' Every call writes to the same temp name, so showing a second document replaces the
            ' file of the first.
            file = structures_publiques_generales.cheminRessourcesApplication & "/temp/" & "Fic" & DMPLibrary.ServicesDMP.XDSDocumentBaseService.getExtensionFromType(cda.typeFichier)
            ' The export runs before the Try, so an error while writing reaches the caller instead
            ' of the message box.
            StreamUtil.ExporterDataDansFichier(cda.contenuFichier, file)

        End If

        Try
            ' A missing file, and any error while starting the process, only show a message;
            ' nothing is reported back to the caller.
            If Not IO.File.Exists(file) Then
                MessageBox.Show("Impossible d'ouvrir le fichier " & file)
            Else
                Dim p = New Process()
                p.StartInfo.FileName = file
                p.StartInfo.Arguments = ""
                p.EnableRaisingEvents = False
                p.Start()
            End If
        Catch ex As Exception
            MessageBox.Show("Impossible d'ouvrir le fichier " & file & vbCrLf & ex.Message)
        End Try
    End Sub
    ''' <summary>
    ''' Plain holder of public fields passed together as one argument; it has no logic, and every
    ''' field starts at its type's default.
    ''' </summary>
    Public Class parametresPositionnementTiersPayant
        Public avecVitale As Boolean
        Public index_beneficiaire As Short
        Public wdref As Date
        Public wsnapmut As DAO.Recordset
        Public complementaire_indiquee As Boolean
        Public pas_de_tiers_payant_complementaire As Boolean
        Public ald As Boolean
        Public medecin_referent As Boolean
        Public mutuelleAnnulee As Boolean
        Public accidentDeTravail As Boolean
    End Class
    ''' <summary>
    ''' Also a plain holder with no logic; its flags start False and its two references start
    ''' Nothing explicitly.
    ''' </summary>
    Public Class parametresDegradeStructure
        Public conventionMedecinReferent As Boolean
        Public etat_accident As structures_publiques_cartevitale.etatAccident = Nothing
        Public useDifferencesGenerales As Boolean
        Public useDifferencesMutuelle As Boolean
        Public droits_mutuelle As DAO.Recordset = Nothing
        Public tpAmo As Boolean = False
        Public tpAmc As Boolean = False
        Public AME As Boolean = False
        Public DRE As Boolean = False
        Public TLA As Boolean = False
        Public SMG As Boolean = False
        Public dechargement_TLA_fait As Boolean = False
    End Class


End Module
