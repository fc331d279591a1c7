' Lets the user attach supporting documents to one care-sheet number, stored as PDF files in a
' directory that getBalScor returns for that number. On load it fills ListView2 with the document
' types allowed for the practitioner's specialty and ListView1 with the files already in the
' directory. Dropping files or scanning fills strFiles or images and shows
' PanelChoixTypeOrdonnance. Picking a type in ListView2 then calls AjouteFichierScorDeType, which
' writes the PDF, checks its size against tailleMaxPJ, offers the PAPIER_ fallback and updates the
' stockage_DES and stockage_SCOR records. listeFichiers is kept index for index with the rows of
' ListView1. Option Compare Text makes every = and Select Case on strings here case-insensitive,
' but not the String methods Replace or Contains.
Option Compare Text
Imports DAO
Imports WIA
Imports System.IO
Imports System.Drawing
Imports System.Drawing.Imaging
Imports TransCAM_Library.accesbd32
Imports TransCAM_Library.mSCOR
Imports Teleservices.fonctionsCommunes
Imports Teleservices.StringUtil
Imports Teleservices.ImprimanteUtil
Imports Teleservices
Imports TransCAM_Library.structures_publiques_generales
Imports structures_publiques_cps

Public Class frmPJScor
    ''' <summary>
    ''' Each type item's image index matches what getImageIndex returns for the code in parentheses,
    ''' and ListView2_Click cuts that code out of the text to use as the file name prefix.
    ''' </summary>
    Dim ListViewItemORDN As New ListViewItem("Ordonnance Normale (ORDN)", 0)
    Dim ListViewItemFSNC As New ListViewItem("Feuille de Soins Papier (FSNC)", 1)
    Dim ListViewItemDSIP As New ListViewItem("Démarche de Soins Infirmiers (DSIP)", 3)
    Dim ListViewItemFSDE As New ListViewItem("Feuille de Soins Papier Degradée (FSDE)", 1)
    Dim ListViewItemAUTP As New ListViewItem("PJ Non Prévue Dans ce Tableau (AUTP)", 2)
    ''' <summary>
    ''' Key used both for getBalScor and for the SDES_CODE lookups in stockage_DES.
    ''' </summary>
    Private _numFse As Integer
    ''' <summary>
    ''' Paths from the last drop; AjouteFichierScorDeType reads them only while images is Nothing.
    ''' </summary>
    Private strFiles() As String
    ''' <summary>
    ''' Nothing means the pending documents are dropped files; a list, even an empty one, means
    ''' scanned pages, and AjouteFichierScorDeType picks its branch on this.
    ''' </summary>
    Private images As List(Of Image) = Nothing
    ''' <summary>
    ''' Full path for each ListView1 row at the same index; every add, delete or rename must change
    ''' both so that row n still maps to listeFichiers(n).
    ''' </summary>
    Private listeFichiers As New List(Of String)
    ''' <summary>
    ''' Size limit in bytes, shared across instances and reread from the ini file on each load; the
    ''' messages show it divided by 1000, so 250000 shows as 250 Ko.
    ''' </summary>
    Public Shared tailleMaxPJ As Integer = 250000
    Public Sub New(ByVal numFse As Integer)
        ' Stored before InitializeComponent so the number is ready when the Load handler runs.
        _numFse = numFse
        ' Cet appel est requis par le concepteur.
        InitializeComponent()

        ' Ajoutez une initialisation quelconque après l'appel InitializeComponent().
    End Sub

    Function getSpecialite() As String
        Dim specialite As String
        ' Only a practitioner row with both identity fields filled counts; identtableprat is
        ' concatenated straight into the SQL.
        Dim recordsetPS As Recordset = bdd.OpenRecordset("select * from praticien where idps = " & identtableprat & " and noidentfac is not null and cleidentfac is not null", RecordsetTypeEnum.dbOpenDynaset, dbOptions)
        If recordsetPS.EOF = True Then
            recordsetPS.Close()
            MessageBox.Show("PS inconnu, verifiez votre carte CPS")
            ' An empty result tells the Load handler to stop before building any list.
            Return ""
        Else
            specialite = recordsetPS.Fields("specialite").Value
        End If
        recordsetPS.Close()
        Return specialite
    End Function
    Private Sub frmPJScor_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Without a specialty the form stays empty: no types, no limit read, no columns.
        Dim specialite As String = getSpecialite()
        If specialite.Length = 0 Then
            Return
        End If
        ' Insert(0, …) puts each new item on top, so the item inserted last is listed first; for
        ' "24" or "86" DSIP shows above ORDN.
        If specialite = "26" Or specialite = "21" Or specialite = "28" Or specialite = "29" Then
            ListView2.Items.Insert(0, ListViewItemORDN)
        ElseIf specialite = "24" Or specialite = "86" Then
            ListView2.Items.Insert(0, ListViewItemORDN)
            ListView2.Items.Insert(0, ListViewItemDSIP)
        Else
            If specialite = "01" Or specialite = "02" Or specialite = "03" Or specialite = "07" Or specialite = "09" Or specialite = "10" Or specialite = "12" Or specialite = "13" Or specialite = "22" Or specialite = "23" Or specialite = "31" Or specialite = "32" Or specialite = "35" Or specialite = "42" Or specialite = "47" Or specialite = "70" Or specialite = "79" Then
                ListView2.Items.Insert(0, ListViewItemORDN)
            End If
            'verif si fsde pre-enregistree
            Dim fseDeg As Recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & _numFse)
            If Not fseDeg.EOF Then
                If fseDeg.Fields("SDES_TYPE_FSE").Value = "G" Then
                    ListView2.Items.Insert(0, ListViewItemFSDE)
                End If
            End If
            fseDeg.Close()
        End If

        ' GetPrivateProfileInt returns the 250000 default when the options/taillePJScor key is
        ' absent from the ini file named by tcecini.
        tailleMaxPJ = DeclareCS32.GetPrivateProfileInt("options", "taillePJScor", _
        250000, _
        structures_publiques_generales.tcecini)

        ' An empty directory path stops loading before the columns are set, leaving ListView1
        ' without columns.
        Dim dirSCOR As String = getBalScor(_numFse, False)

        If dirSCOR.Length = 0 Then
            Return
        End If


        ' Column 1 holds PAPIER or NUMERIQUE; MouseUp and MenuItemPapier_Click read it as
        ' SubItems(1).
        ListView1.View = View.Details
        ListView1.Columns.Add("Fichier", 340)
        ListView1.Columns.Add("Type", 100)
        ListView1.Columns(1).TextAlign = HorizontalAlignment.Center

        ListView1.AllowDrop = True
        ListView1.FullRowSelect = True
        ListView1.MultiSelect = False
        ListView1.SmallImageList = ImageList1

        ' Cleared so that index 0 of listeFichiers lines up with the first row added below.
        listeFichiers.Clear()
        If Directory.Exists(dirSCOR) Then
            ' Every file in the directory is listed, whatever its name, in enumeration order;
            ' subfolders are not searched.
            For Each filePath As String In Directory.EnumerateFiles(dirSCOR)
                addItemToList(filePath)
            Next
        End If

        TableLayoutPanel1.BringToFront()
        LblGlisser.BringToFront()

    End Sub
    ''' <summary>
    ''' Adds the path and its row in one call, which is what keeps listeFichiers and ListView1
    ''' aligned.
    ''' </summary>
    Sub addItemToList(ByVal nomFichierComplet As String)

        ' The path is appended before the row is created, and both always land at the end, so they
        ' take the same index.
        listeFichiers.Add(nomFichierComplet)

        ListView1.Items.Add(New ListViewItem(Path.GetFileName(nomFichierComplet)))
        Dim scorPapier As Boolean = False
        ' File names follow TYPE_timestamp.pdf or PAPIER_TYPE_timestamp.pdf, a dropped file's with
        ' its rank after the timestamp. "ORDN_x.pdf" splits into 2 parts and takes the icon from
        ' part 0. "PAPIER_ORDN_x.pdf" splits into 3 parts: part 0 marks it as paper and part 1
        ' gives the icon.
        Dim typeFic As String() = Path.GetFileName(nomFichierComplet).Split("_"c)
        ' A name with no underscore, such as "scan.pdf", gets no icon and is labelled NUMERIQUE;
        ' "PAPIER_x.pdf" splits into only 2 parts, so it keeps icon 5 and is labelled PAPIER.
        If typeFic.Length > 1 Then
            Dim imageIndex As Integer = getImageIndex(typeFic(0))
            ' Index 5 is returned only for the PAPIER prefix, so it doubles as the paper marker.
            If imageIndex = 5 Then
                scorPapier = True
                If typeFic.Length > 2 Then
                    imageIndex = getImageIndex(typeFic(1))
                End If
            End If
            ListView1.Items(ListView1.Items.Count - 1).UseItemStyleForSubItems = False
            ListView1.Items(ListView1.Items.Count - 1).ImageIndex = imageIndex

        End If
        If scorPapier Then
            ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("PAPIER")
        Else
            ListView1.Items(ListView1.Items.Count - 1).SubItems.Add("NUMERIQUE")
        End If

    End Sub
    ''' <summary>
    ''' Maps a type code to an ImageList1 index: FSNC and FSDE share 1, PAPIER is 5 and any other
    ''' text gets 6; under Option Compare Text, "ordn" matches ORDN.
    ''' </summary>
    Public Function getImageIndex(ByVal typeFic As String) As Integer
        Select Case typeFic
            Case "ORDN"
                Return 0
            Case "FSNC"
                Return 1
            Case "DSIP"
                Return 3
            Case "FSDE"
                Return 1
            Case "AUTP"
                Return 2
            Case "PAPIER"
                Return 5
            Case Else
                Return 6
        End Select
    End Function

    Private Sub ListView1_DragEnter(ByVal sender As Object, ByVal e As DragEventArgs) Handles ListView1.DragEnter
        ' Only a file list from the shell is accepted; anything else shows the no-drop cursor.
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then

            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ListView1_DragDrop(ByVal sender As Object, ByVal e As DragEventArgs) Handles ListView1.DragDrop
        ' The drop is only recorded here; nothing is written until a type is chosen in ListView2.
        strFiles = e.Data.GetData(DataFormats.FileDrop)
        ' Resetting images sends the next AjouteFichierScorDeType call down the dropped-file
        ' branch.
        images = Nothing

        PanelChoixTypeOrdonnance.Visible = True
        PanelChoixTypeOrdonnance.BringToFront()

    End Sub

    ''' <summary>
    ''' Bit flags of the WIA document-handling status property; FEED_READY is the one tested when
    ''' deciding whether to scan another page.
    ''' </summary>
    Class WIA_DPS_DOCUMENT_HANDLING_STATUS

        Public Const FEED_READY As Integer = &H1
        Public Const FLAT_READY As Integer = &H2
        Public Const DUP_READY As Integer = &H4
        Public Const FLAT_COVER_UP As Integer = &H8
        Public Const PATH_COVER_UP As Integer = &H10
        Public Const PAPER_JAM As Integer = &H20

    End Class

    ''' <summary>
    ''' Bit flags for the WIA document-handling select and capabilities properties; the scan code
    ''' uses FEEDER and FLATBED.
    ''' </summary>
    Public Enum WIA_DPS_DOCUMENT_HANDLING_SELECT
        FEEDER = &H1
        FLATBED = &H2
        DUPLEX = &H4
        FRONT_FIRST = &H8
        BACK_FIRST = &H10
        FRONT_ONLY = &H20
        BACK_ONLY = &H40
        [NEXT_PAGE] = &H80
        PREFEED = &H100
        AUTO_ADVANCE = &H200
    End Enum
    ''' <summary>
    ''' Property IDs are built up in blocks of 1024: DIP starts at 2, DPA at 1026, DPC at 2050 and
    ''' DPS at 3074, so status is 3087 (&amp;HC0F), select 3088 (&amp;HC10) and pages 3096
    ''' (&amp;HC18), the same values as the private constants below.
    ''' </summary>
    Class WIA_PROPERTIES

        Public Const WIA_RESERVED_FOR_NEW_PROPS As Integer = 1024
        Public Const WIA_DIP_FIRST As Integer = 2
        Public Const WIA_DPA_FIRST As Integer = WIA_DIP_FIRST + WIA_RESERVED_FOR_NEW_PROPS
        Public Const WIA_DPC_FIRST As Integer = WIA_DPA_FIRST + WIA_RESERVED_FOR_NEW_PROPS
        '
        'Scanner only device Properties (DPS)
        '
        Public Const WIA_DPS_FIRST As Integer = WIA_DPC_FIRST + WIA_RESERVED_FOR_NEW_PROPS
        Public Const WIA_DPS_DOCUMENT_HANDLING_STATUS As Integer = WIA_DPS_FIRST + 13
        Public Const WIA_DPS_DOCUMENT_HANDLING_SELECT As Integer = WIA_DPS_FIRST + 14
        Public Const WIA_DPS_PAGES As Integer = WIA_DPS_FIRST + 22

        '
        'Color Connection Access Properties
        '
        Public Const WIA_IPA_DEPTH As String = "4104"

        '
        'Color Connection Scanner Device Properties
        '
        Public Const WIA_SCAN_COLOR_MODE As String = "6146"
        Public Const WIA_HORIZONTAL_SCAN_RESOLUTION_DPI As String = "6147"
        Public Const WIA_VERTICAL_SCAN_RESOLUTION_DPI As String = "6148"
        Public Const WIA_HORIZONTAL_SCAN_START_PIXEL As String = "6149"
        Public Const WIA_VERTICAL_SCAN_START_PIXEL As String = "6150"
        Public Const WIA_HORIZONTAL_SCAN_SIZE_PIXELS As String = "6151"
        Public Const WIA_VERTICAL_SCAN_SIZE_PIXELS As String = "6152"
        Public Const WIA_SCAN_BRIGHTNESS_PERCENTS As String = "6154"
        Public Const WIA_SCAN_CONTRAST_PERCENTS As String = "6155"


    End Class

    ''' <summary>
    ''' &amp;HC0E is 3086, that is WIA_DPS_FIRST + 12, the property just before the handling status.
    ''' </summary>
    Private Const DEVICE_PROPERTY_DOCUMENT_HANDLING_CAPABILITIES_ID As Integer = &HC0E

    Private Const DEVICE_PROPERTY_DOCUMENT_HANDLING_STATUS_ID As Integer = &HC0F
    Private Const DEVICE_PROPERTY_DOCUMENT_HANDLING_SELECT_ID As Integer = &HC10
    Private Const DEVICE_PROPERTY_PAGES_ID As Integer = &HC18
    ''' <summary>
    ''' Linear search that returns the first property with the ID, or Nothing when the collection
    ''' lacks it.
    ''' </summary>
    Public Shared Function FindProperty(ByRef properties As WIA.Properties, ByVal propertyId As Integer) As WIA.Property

        Dim log As String = ""

        For Each p As WIA.Property In properties
            log &= p.PropertyID & vbCrLf
            If p.PropertyID = propertyId Then
                Return p
            End If
        Next

        Return Nothing
    End Function
    ''' <summary>
    ''' Returns Nothing for a missing property; callers assigning it to an Integer then get 0, so
    ''' every capability bit test fails and the feeder is treated as absent.
    ''' </summary>
    Public Function GetDeviceProperty(ByRef properties As IProperties, ByVal propertyId As Integer) As Object
        Dim p As WIA.Property = FindProperty(properties, propertyId)
        If p Is Nothing Then
            Return Nothing
        Else
            Return p.Value
        End If
    End Function
    ''' <summary>
    ''' Sets the value of a device or item property; a property the device does not have is left
    ''' alone.
    ''' </summary>
    Public Sub SetDeviceProperty(ByRef properties As IProperties, ByVal propertyId As Integer, ByVal value As Object)
        Dim p As WIA.Property = FindProperty(properties, propertyId)
        If p IsNot Nothing Then p.Value = value
    End Sub
    ''' <summary>
    ''' Requested handling is applied only when it shares a bit with the device capabilities: FEEDER
    ''' (1) with capabilities 3 gives 1 And 3 = 1 and is applied, while with capabilities 2 it gives
    ''' 0 and nothing is set.
    ''' </summary>
    Public Sub SelectDeviceDocumentHandling(ByVal device As Device, ByVal handling As WIA_DPS_DOCUMENT_HANDLING_SELECT)
        Dim lhandling As Integer = handling

        Dim capabilities As Integer = GetDeviceProperty(device.Properties, DEVICE_PROPERTY_DOCUMENT_HANDLING_CAPABILITIES_ID)
        If lhandling And capabilities Then
            If lhandling And WIA_DPS_DOCUMENT_HANDLING_SELECT.FEEDER Then
                ' For the feeder, the page count is set to 1 before the handling is selected, as
                ' btScanner_Click also does.
                SetDeviceProperty(device.Properties, DEVICE_PROPERTY_PAGES_ID, 1)
            End If
            SetDeviceProperty(device.Properties, DEVICE_PROPERTY_DOCUMENT_HANDLING_SELECT_ID, lhandling)
        End If
    End Sub
    ''' <summary>
    ''' Returns True only when the select property has the FEEDER bit and the status property has
    ''' FEED_READY; on a flatbed it returns False, so the scan loop stops after one page.
    ''' </summary>
    Private Function ScannerPossedeDocumentsEnAttente(ByRef properties As IProperties) As Boolean

        Dim pselect As WIA.Property = Nothing
        Dim pstatus As WIA.Property = Nothing
        ' One pass over the properties picks up both select and status instead of two FindProperty
        ' searches.
        For Each p As WIA.Property In properties
            If p.PropertyID = DEVICE_PROPERTY_DOCUMENT_HANDLING_SELECT_ID Then
                pselect = p
            End If
            If p.PropertyID = DEVICE_PROPERTY_DOCUMENT_HANDLING_STATUS_ID Then
                pstatus = p
            End If
        Next
        Dim bFeederSelected As Boolean = False
        If pselect IsNot Nothing Then
            If Convert.ToUInt32(pselect.Value) And WIA_DPS_DOCUMENT_HANDLING_SELECT.FEEDER Then
                ' Example: select 1 and status 1 give 1 And 1 = 1, so another page is pulled;
                ' status 0 gives 0 and the loop ends.
                bFeederSelected = Convert.ToUInt32(pstatus.Value) And WIA_DPS_DOCUMENT_HANDLING_STATUS.FEED_READY
            End If
        End If
        Return bFeederSelected
    End Function
    ''' <summary>
    ''' Turns the TrackBar1 level into item properties: levels 0 to 3 raise the resolution through
    ''' 100, 200, 300 and 600 dpi with depth 1 and color mode 4, while level 4 uses 300 dpi with
    ''' depth 2 and color mode 1.
    ''' </summary>
    Private Sub setDeviceQuality(ByRef properties As IProperties)
        ' If one property write throws, the remaining writes for that level are skipped and the
        ' scan goes ahead with the properties set so far.
        Try
            Select Case TrackBar1.Value
                Case 0
                    'Etat minimal : 1
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_IPA_DEPTH, 1)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_HORIZONTAL_SCAN_RESOLUTION_DPI, 100)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_VERTICAL_SCAN_RESOLUTION_DPI, 100)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_SCAN_COLOR_MODE, 4)
                Case 1
                    'Etat faible : 2
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_IPA_DEPTH, 1)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_HORIZONTAL_SCAN_RESOLUTION_DPI, 200)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_VERTICAL_SCAN_RESOLUTION_DPI, 200)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_SCAN_COLOR_MODE, 4)
                Case 2
                    'Etat moyenne : 3
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_IPA_DEPTH, 1)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_HORIZONTAL_SCAN_RESOLUTION_DPI, 300)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_VERTICAL_SCAN_RESOLUTION_DPI, 300)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_SCAN_COLOR_MODE, 4)
                Case 3
                    'Etat haute : 4
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_IPA_DEPTH, 1)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_HORIZONTAL_SCAN_RESOLUTION_DPI, 600)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_VERTICAL_SCAN_RESOLUTION_DPI, 600)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_SCAN_COLOR_MODE, 4)
                Case 4
                    'Etat Maximal : 5

                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_IPA_DEPTH, 2)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_HORIZONTAL_SCAN_RESOLUTION_DPI, 300)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_VERTICAL_SCAN_RESOLUTION_DPI, 300)
                    SetDeviceProperty(properties,
                                  WIA_PROPERTIES.WIA_SCAN_COLOR_MODE, 1)
            End Select
        Catch ex As Exception

        End Try
    End Sub
    Private Sub btScanner_Click(sender As Object, e As EventArgs) Handles btScanner.Click
        ' Fails early when no directory is available, before any device dialog is opened.
        Dim dirSCOR As String = getBalScor(_numFse, True)
        If dirSCOR.Length = 0 Then
            Return
        End If
        ' A fresh list, even before a page arrives, is what routes AjouteFichierScorDeType to the
        ' scan branch.
        images = New List(Of Image)
        Dim scanner As WIA.CommonDialog = New WIA.CommonDialog
        Dim myDevice As WIA.Device
        Try
            ' The error text is searched for the WIA code that this handler reports as no
            ' compatible scanner; after any exception myDevice stays Nothing and the method
            ' returns below.
            myDevice = scanner.ShowSelectDevice(WIA.WiaDeviceType.ScannerDeviceType, True)
        Catch ex As Exception
            If ex.Message.Contains("0x80210015") Then
                MessageBox.Show("Pas de Scanner compatible WIA détecté. Vérifiez que votre scanner est bien branché. Si c'est le cas vérifiez que votre scanner est bien compatible WIA (en particulier les scanners SCANSNAP ne semblent pas compatibles). Si c'est le cas, installez les drivers WIA de votre scanner")

            Else
                MessageBox.Show(ex.Message)
            End If

        End Try

        If myDevice Is Nothing Then
            Return
        End If
        Dim actualDevice As WIA.Device = Nothing

        Dim wm As WIA.DeviceManager = New WIA.DeviceManager

        ' The device picked in the dialog is found again by ID in the DeviceManager and connected,
        ' and all later property changes and transfers go through actualDevice.
        For Each myDeviceInfo As WIA.DeviceInfo In wm.DeviceInfos

            If myDeviceInfo.DeviceID = myDevice.DeviceID Then

                Dim myproperties As WIA.Properties = myDeviceInfo.Properties
                actualDevice = myDeviceInfo.Connect
                Exit For

            End If

        Next
        Dim isBot As Boolean = False
        ' A device that reports feeder capability is switched to the feeder, one page per
        ' transfer; isBot remembers this so an empty feeder can fall back to the flatbed.
        Dim capabilities As Integer = GetDeviceProperty(actualDevice.Properties, DEVICE_PROPERTY_DOCUMENT_HANDLING_CAPABILITIES_ID)
        If WIA_DPS_DOCUMENT_HANDLING_SELECT.FEEDER And capabilities Then
            isBot = True
            SetDeviceProperty(actualDevice.Properties, DEVICE_PROPERTY_PAGES_ID, 1)
            SetDeviceProperty(actualDevice.Properties, DEVICE_PROPERTY_DOCUMENT_HANDLING_SELECT_ID, WIA_DPS_DOCUMENT_HANDLING_SELECT.FEEDER)
        End If
        ' WIA item collections start at 1, so Item(1) is the first scan item; the quality settings
        ' go on the item, not on the device.
        setDeviceQuality(actualDevice.Items.Item(1).Properties)

        Dim continueScan As Boolean = True

        While continueScan

            Try
                ' Each page is transferred as PNG, decoded into a Bitmap in memory and added to
                ' images, and the loop goes on only while the feeder still reports paper.
                Dim imageFile As WIA.ImageFile = scanner.ShowTransfer(actualDevice.Items.Item(1), WIA.FormatID.wiaFormatPNG)
                Dim aa As Byte() = imageFile.FileData.BinaryData()
                Dim image As Bitmap = Bitmap.FromStream(New MemoryStream(aa))
                images.Add(image)
                continueScan = ScannerPossedeDocumentsEnAttente(actualDevice.Properties)


            Catch ex As Exception
                ' This handler reads the WIA code as "no page to scan". With no page yet and the
                ' feeder in use, it switches to the flatbed, reapplies the quality and retries.
                ' With no page on the flatbed, it shows a message and exits. Once pages exist, it
                ' just ends the loop and keeps them.
                If ex.Message.Contains("0x80210003") Then
                    If images.Count = 0 Then
                        If isBot Then

                            isBot = False
                            SetDeviceProperty(actualDevice.Properties, DEVICE_PROPERTY_DOCUMENT_HANDLING_SELECT_ID, WIA_DPS_DOCUMENT_HANDLING_SELECT.FLATBED)
                            setDeviceQuality(actualDevice.Items.Item(1).Properties)
                            Continue While
                        Else

                            MsgBox("Pas de page à scanner" & vbCrLf & ex.Message)
                            Exit Sub

                        End If
                    End If
                    continueScan = False
                Else
                    MsgBox(ex.Message)
                    ' Any other error leaves without showing the type panel, so the pages already
                    ' scanned are not written.
                    Exit Sub
                End If
            End Try


        End While
        ' The pages are written only after the user picks a type in ListView2.
        PanelChoixTypeOrdonnance.Visible = True
        PanelChoixTypeOrdonnance.BringToFront()

    End Sub
    Private Sub ListView1_DoubleClick(sender As Object, e As EventArgs) Handles ListView1.DoubleClick
        Dim repertoire As Object
        If ListView1.SelectedItems.Count = 0 Then
            Return
        End If
        ' The selected row's index is the index of its path in listeFichiers.
        Dim nomFic As String = listeFichiers(ListView1.SelectedItems(0).Index)
        nomFic = repertoire & nomFic
        Try
            If Not File.Exists(nomFic) Then
                MessageBox.Show("Impossible d'ouvrir le fichier " & nomFic)
            Else
                ' The document itself is the file name of the process, so with the .NET Framework
                ' default of shell execution it opens in its associated application.
                Dim exeProcess As New System.Diagnostics.Process()
                With exeProcess
                    .StartInfo.FileName = nomFic
                    .StartInfo.Arguments = ""
                    .EnableRaisingEvents = False
                End With
                exeProcess.Start()
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

    ''' <summary>
    ''' Writes the pending documents as one or more PDFs of the given type, lists them in ListView1
    ''' and then updates the stockage_DES record; it reads strFiles or images, whichever the last
    ''' drop or scan set.
    ''' </summary>
    Public Sub AjouteFichierScorDeType(ByVal typeFic As String)
        Dim dirSCOR As String = getBalScor(_numFse, True)
        Dim dcr As Date = DateTime.Now
        ' The name comes from the type code and a timestamp to the second, followed for a dropped
        ' file by its rank in the drop. When that name already exists, nothing is written.
        Dim fic1 As String = typeFic & "_" & dcr.ToString("yyyyMMddHHmmss") & ".pdf"
        Dim nomFicMoselle As String = dirSCOR & "/" & fic1
        If images Is Nothing Then
            For Each stf As String In strFiles
                ' Each dropped file gets its rank in the drop after the timestamp; Array.IndexOf
                ' returns the first match, so a path dropped twice reuses the same name and its
                ' second copy is skipped by the File.Exists test.
                fic1 = typeFic & "_" & dcr.ToString("yyyyMMddHHmmss") & "_" & Array.IndexOf(strFiles, stf) & ".pdf"
                nomFicMoselle = dirSCOR & "/" & fic1

                If dirSCOR.Length = 0 Then
                    Continue For
                Else
                    If Not File.Exists(nomFicMoselle) Then
                        Dim extPJ As String = Path.GetExtension(stf)
                        If extPJ.ToLower() = ".pdf" Then
                            ' A PDF is copied, then converted; on a conversion error the method
                            ' returns at once, skipping the remaining dropped files and the
                            ' stockage_DES update.
                            copyToPdf17(stf, nomFicMoselle)
                            Try
                                convertToPdfA1A(nomFicMoselle)
                            Catch ex As Exception
                                If (ex.Message.Contains("10 pages of PDF")) Then
                                    MessageBox.Show("Le document que vous essayez de joindre est trop grand. Vous ne pouvez pas envoyer un document de plus de 10 pages")
                                Else
                                    MessageBox.Show(ex.Message)
                                End If

                                Return
                            End Try
                            Dim fich As New FileInfo(nomFicMoselle)
                            ' Compression is tried only on PDFs larger than the limit; the size
                            ' check below still decides whether the result is listed.
                            If fich.Length > tailleMaxPJ Then
                                compresserPDF(nomFicMoselle)
                            End If

                        Else
                            Dim encoders As ImageCodecInfo() = ImageCodecInfo.GetImageEncoders()
                            Dim extOk As Boolean = False
                            ' An image is accepted when any GDI+ encoder lists its extension, such
                            ' as ".JPG" within "*.JPG;*.JPEG;*.JPE;*.JFIF"; it is then rendered
                            ' alone into a PDF.
                            For Each codec As ImageCodecInfo In encoders
                                If (codec.FilenameExtension.Contains(extPJ.ToUpper())) Then
                                    extOk = True
                                    Exit For
                                End If
                            Next
                            If extOk Then

                                images = New List(Of Image)
                                Dim image1 As Bitmap = New Bitmap(New MemoryStream(File.ReadAllBytes(stf)))
                                images.Add(image1)
                                ImprPdf1A_Images(images, nomFicMoselle, 7, True)
                            Else
                                MessageBox.Show("Format de fichier non supporté : " & extPJ)
                                Continue For
                            End If

                        End If

                        ' Under the limit the file is listed. Otherwise the user chooses: Yes
                        ' renames it with the PAPIER_ prefix and lists it as paper, No deletes it.
                        ' With 250000, a 260000-byte file triggers the prompt.
                        Dim fichResultImp As New FileInfo(nomFicMoselle)
                        If fichResultImp.Length < tailleMaxPJ Then
                            addItemToList(nomFicMoselle)
                        Else
                            If MessageBox.Show("Le fichier numérisé dépasse la taille maximale autorisée (" & Convert.ToInt32(tailleMaxPJ / 1000) & "Ko)" & vbCrLf & "Vous pouvez essayer de réduire la qualité et relancer un Scan, Passer en Collecte Papier ou Abandonner la procédure" & vbCrLf & "Souhaitez vous passer en Collecte Papier ?", "Taille de Scan trop Importante", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                                fic1 = "PAPIER_" & fic1
                                File.Move(nomFicMoselle, dirSCOR & "/" & fic1)
                                addItemToList(dirSCOR & "/" & fic1)
                            Else
                                File.Delete(nomFicMoselle)
                            End If
                        End If
                    End If
                End If
            Next
        Else
            Try
                ' All scanned pages go into one PDF under the timestamp name; if that name already
                ' exists nothing is written or listed, but the record update below still runs.
                If Not File.Exists(nomFicMoselle) Then

                    ImprPdf1A_Images(images, nomFicMoselle, 7, False)
                    Dim fichResultImp As New FileInfo(nomFicMoselle)
                    If fichResultImp.Length < tailleMaxPJ Then
                        addItemToList(nomFicMoselle)
                    Else
                        ' Second attempt: each page is halved in width and height and reduced to 4
                        ' bits per pixel indexed before the PDF is rendered again into the same
                        ' file.
                        Dim imgs2 As New List(Of Image)
                        For ii = 0 To images.Count - 1

                            Dim image2 As Image = ReduireQualiteImage(images.Item(ii), System.Drawing.Imaging.PixelFormat.Format4bppIndexed)
                            imgs2.Add(image2)
                        Next
                        ImprPdf1A_Images(imgs2, nomFicMoselle, 7, False)
                        Dim fichResultImp2 As New FileInfo(nomFicMoselle)
                        If fichResultImp2.Length < tailleMaxPJ Then
                            addItemToList(nomFicMoselle)
                        Else
                            ' Still over the limit after reduction, the same paper-or-delete
                            ' choice is offered as for dropped files.
                            If MessageBox.Show("Le fichier numérisé dépasse la taille maximale autorisée (" & Convert.ToInt32(tailleMaxPJ / 1000) & "Ko)" & vbCrLf & "Vous pouvez essayer de réduire la qualité et relancer un Scan, Passer en Collecte Papier ou Abandonner la procédure" & vbCrLf & "Souhaitez vous passer en Collecte Papier ?", "Taille de Scan trop Importante", MessageBoxButtons.YesNo) = DialogResult.Yes Then
                                fic1 = "PAPIER_" & fic1
                                File.Move(nomFicMoselle, dirSCOR & "/" & fic1)
                                addItemToList(dirSCOR & "/" & fic1)
                            Else
                                File.Delete(nomFicMoselle)
                            End If
                        End If

                    End If
                End If

            Catch ex As Exception
                MessageBox.Show(ex.Message)
                Return
            End Try

        End If

            'Verif pour EN_ATTENTE_PJ FALSE si fse n'a pas d'autres docs 

            Dim stockageDES As recordset = bdd.OpenRecordset("select * from stockage_DES where SDES_CODE = " & _numFse)
            If Not stockageDES.EOF Then
                stockageDES.edit()
                stockageDES.Fields("SDES_AVEC_SCOR").Value = True
                Dim statutPJ As String = ""
                ' Only when getStatutPjScorFSE reports PJ_PRESENTES is the waiting flag cleared;
                ' otherwise Update saves just the SCOR flag set above.
                If getStatutPjScorFSE(_numFse, statutPJ) = StatutPJSCOR.PJ_PRESENTES Then
                    ' The lot number is read while the record is still open, since the recordset
                    ' is closed and reopened on the lot below.
                    Dim noLot As Integer = zerosinull(stockageDES.Fields("SDES_NO_LOT"))
                    stockageDES.Fields("SDES_EN_ATTENTE_PJ").Value = False
                    ' Saving before the lot query lets the loop below see this record as no longer
                    ' waiting.
                    stockageDES.Update()
                    If noLot > 0 Then
                        stockageDES.Close()
                        stockageDES = bdd.OpenRecordset("select * from stockage_DES where SDES_NO_LOT = " & noLot)
                        Dim lotPretAReconstituer As Boolean = True
                        ' The lot is ready only if none of its stockage_DES records still waits
                        ' for documents; a single True keeps it waiting.
                        While Not stockageDES.EOF
                            If stockageDES.Fields("SDES_EN_ATTENTE_PJ").Value Then
                                lotPretAReconstituer = False
                            End If
                            stockageDES.MoveNext()
                        End While
                        If lotPretAReconstituer = True Then
                            ' A ready lot either gets a new stockage_SCOR entry or has its
                            ' existing entry set to ETATLOT_ARECONSTITUER.
                            Dim stockageScor As recordset = TransCAM_Library.accesbd32.bdd.OpenRecordset("select * from stockage_SCOR where SSCOR_NO_LOT = " & noLot)
                            If stockageScor.EOF = True Then
                                creerStockageScor(noLot, False, True)
                            Else
                                stockageScor.Edit()
                                stockageScor.Fields("ENV_ETAT").Value = TransCAM_Library.structures_publiques_fse.EtatLot.ETATLOT_ARECONSTITUER
                                stockageScor.update()
                            End If
                            stockageScor.close()
                        End If
                    End If
                Else
                    stockageDES.Update()
                End If
                stockageDES.Close()
            End If

    End Sub
    Function ReduireQualiteImage(ByVal image As Image, ByVal format As Imaging.PixelFormat) As Image
        'https://www.daniweb.com/programming/software-development/threads/41793/compressing-a-picture-size-in-vb-net
        Dim imageResized As New Bitmap(image, CInt(image.Width / 2), CInt(image.Height / 2))
        ' Clone with a rectangle covering the whole resized bitmap changes only the pixel format,
        ' Format4bppIndexed in the scan branch.
        Dim imageResized2 As Bitmap = imageResized.Clone(New Rectangle(0, 0, imageResized.Width, imageResized.Height), format)
        image = imageResized2
        Return imageResized2
    End Function
    'Permet de convertir une image png en jpeg. Ne semble pas changer grand choses... Doit réduire la taille des PDF générés mais reste toujours > 250Ko
    Function ConvertImageToJPG(ByVal image As Image) As Image
        ' The image is encoded as JPEG into memory and decoded again as a new Bitmap.
        Dim ms = New MemoryStream()
        image.Save(ms, ImageFormat.Jpeg)
        Return Bitmap.FromStream(ms)
    End Function

    Function ReduireQualiteImageJPG(ByVal image As Image, ByVal quality As Long) As Image
        Dim ms As New MemoryStream()
        ' The JPEG codec is found by the JPEG format GUID; First throws if none matches.
        Dim jpgEncoder = ImageCodecInfo.GetImageDecoders().First(Function(c) c.FormatID = ImageFormat.Jpeg.Guid)

        Dim myEncoderParameters = New EncoderParameters(1)
        ' GDI+ reads Encoder.Quality as a Long from 0 to 100, lower values giving smaller, lossier
        ' output.
        myEncoderParameters.Param(0) = New EncoderParameter(Encoder.Quality, quality)

        image.Save(ms, jpgEncoder, myEncoderParameters)
        Return Bitmap.FromStream(ms)
    End Function
    ''' <summary>
    ''' Item last highlighted by the hover effect in ListView2, so its colors can be reset when the
    ''' mouse moves on.
    ''' </summary>
    Private previousListViewItem As ListViewItem = Nothing
    Private Sub ListView2_Click(sender As Object, e As EventArgs) Handles ListView2.Click
        ' Clicking a type commits the pending drop or scan under that type.
        Dim item As ListViewItem = ListView2.SelectedItems.Item(0)
        If item Is Nothing Then
            Return
        End If
        Dim typeFic As String = item.Text
        Dim pos As Integer = typeFic.indexOf("(")
        ' "Ordonnance Normale (ORDN)" yields ORDN, the prefix that becomes the file name and that
        ' getImageIndex maps back to an icon.
        typeFic = lireEntreCaracteres(typeFic, pos, "(", ")")
        typeFic = typeFic.Replace("(", "").Replace(")", "")
        ' Bringing the file table to the front covers the type panel again.
        TableLayoutPanel1.BringToFront()
        LblGlisser.BringToFront()
        AjouteFichierScorDeType(typeFic)
    End Sub

    Private Sub ListView2_MouseMove(sender As Object, e As MouseEventArgs) Handles ListView2.MouseMove
        ' ListView2 has no built-in hover highlight, so the item under the pointer is painted with
        ' the system highlight colors by hand.
        Dim item As ListViewItem = ListView2.GetItemAt(e.X, e.Y)

        If item Is Nothing Then Exit Sub

        If Not (previousListViewItem Is Nothing) Then
            ' Still on the same item: nothing is repainted.
            If item.Index = previousListViewItem.Index Then Exit Sub
            ' Setting the colors to Nothing gives Color.Empty, which returns the previous item to
            ' the list's own colors.
            previousListViewItem.ForeColor = Nothing
            previousListViewItem.BackColor = Nothing
        End If

        item.ForeColor = Color.FromKnownColor(KnownColor.HighlightText)
        item.BackColor = Color.FromKnownColor(KnownColor.Highlight)
        previousListViewItem = item

    End Sub

    Private Sub ListView1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView1.KeyDown
        If ListView1.SelectedItems.Count = 0 Then
            Return
        End If
        If e.KeyCode = Keys.Delete Then
            ' Delete removes the file from disk, its row and its path at the same index, then
            ' selects the row that moved into that index so repeated presses keep deleting.
            Dim num As Integer = ListView1.SelectedIndices(0)

            Dim nomFic As String = listeFichiers(num)
            Try
                If File.Exists(nomFic) Then
                    File.Delete(nomFic)
                End If
                ' If File.Delete throws, the catch is reached before these lines, so the row and
                ' its path stay listed.
                ListView1.Items.Remove(ListView1.SelectedItems(0))
                listeFichiers.RemoveAt(num)
                ' Example: deleting row 2 of 4 selects the former row 3, now row 2; deleting the
                ' last row leaves nothing selected.
                If num < ListView1.Items.Count Then
                    ListView1.Items(num).Selected = True
                End If
            Catch ex As Exception
                MessageBox.Show(ex.Message)
            End Try

        End If
    End Sub

    Private Sub TrackBar1_Scroll(sender As Object, e As EventArgs) Handles TrackBar1.Scroll
        ' The labels follow the five levels that setDeviceQuality applies at the next scan.
        Select Case TrackBar1.Value
            Case 0
                LabelQualite.Text = "Minimale"
            Case 1
                LabelQualite.Text = "Faible"
            Case 2
                LabelQualite.Text = "Moyenne"
            Case 3
                LabelQualite.Text = "Haute"
            Case 4
                LabelQualite.Text = "Maximale"
        End Select

    End Sub

    Private Sub ListView1_MouseUp(sender As Object, e As MouseEventArgs) Handles ListView1.MouseUp
        If e.Button = MouseButtons.Right Then
            If ListView1.SelectedItems.Count > 0 Then
                ' A new menu is built on each right-click so its single entry offers the opposite
                ' of the row's current mode.
                Dim cm As ContextMenu = New ContextMenu
                Dim MenuItemPapier As MenuItem
                ' Rows from addItemToList always carry the mode text as SubItems(1).
                If ListView1.SelectedItems(0).SubItems.Count > 0 Then
                    If ListView1.SelectedItems(0).SubItems(1).Text = "PAPIER" Then
                        MenuItemPapier = New MenuItem("Passer en Mode Normal")
                    Else
                        MenuItemPapier = New MenuItem("Passer en Mode Papier")
                    End If
                Else
                    MenuItemPapier = New MenuItem("Passer en Mode Papier")

                End If
                AddHandler MenuItemPapier.Click, AddressOf MenuItemPapier_Click
                cm.MenuItems.Add(MenuItemPapier)
                ListView1.ContextMenu = cm
            End If
        End If
    End Sub
    ''' <summary>
    ''' Toggles the PAPIER_ prefix on the file name. The stored path is updated after the move, and
    ''' a missing file only changes the label.
    ''' </summary>
    Private Sub MenuItemPapier_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' The selected index is used for both listeFichiers and the row, relying on their
        ' alignment.
        Dim num As Integer = ListView1.SelectedIndices(0)
        Dim nomFic As String = listeFichiers(num)
        Dim nomFicPapier As String
        Dim passePapier As Boolean = False
        If ListView1.SelectedItems(0).SubItems(1).Text = "PAPIER" Then
            nomFicPapier = Path.GetFileName(nomFic)
            ' String.Replace is case-sensitive and removes every occurrence of "PAPIER_", while
            ' the PAPIER label test above ignores case under Option Compare Text:
            ' "PAPIER_ORDN_x.pdf" becomes "ORDN_x.pdf".
            nomFicPapier = nomFicPapier.Replace("PAPIER_", "")
        Else
            nomFicPapier = "PAPIER_" & Path.GetFileName(nomFic)
            passePapier = True
        End If
        Try
            Dim pathDirSCOR As String = Path.GetDirectoryName(nomFic)
            If File.Exists(nomFic) Then
                ' File.Move throws when the target name exists; the catch then leaves the path and
                ' label unchanged, because they are updated only after the move.
                File.Move(nomFic, pathDirSCOR & "/" & nomFicPapier)
            End If
            listeFichiers(num) = pathDirSCOR & "/" & nomFicPapier
            If passePapier Then
                ListView1.Items(num).SubItems(1).Text = "PAPIER"
            Else
                ListView1.Items(num).SubItems(1).Text = "NUMERIQUE"
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message)
        End Try

    End Sub

End Class
