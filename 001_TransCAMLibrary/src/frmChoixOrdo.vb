Option Compare Text
Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Drawing
Imports System.Drawing.Imaging
Imports System.Windows.Forms
Imports Teleservices


Public Class frmChoixOrdo
    Public texte As String
    Public identPatient As Integer
    Public ordonnanceChoisie As String = ""
    Dim listeFichiers As New List(Of String)()
    Private isManualSelection As Boolean = False
    Dim itemSelectionne As Integer = -1

    Private Sub OK_Button_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles OK_Button.Click
        Me.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.Close()
    End Sub

    Private Sub frmChoixOrdo_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        '
        '   Texte d'accompagnement de la Feuille de Soins
        '
        TextBox1.Text = texte

        '
        '   Configuration du IMAGE LIST
        '
        ListView1.View = View.LargeIcon
        ListView1.AllowDrop = True
        ListView1.HideSelection = False
        ListView1.MultiSelect = False
        ListView1.Scrollable = True
        ListView1.LargeImageList = ImageList1
        ' Every thumbnail is scaled to 100 pixels wide and 10 pixels shorter than the list. This
        ' is set in Load before any image is added, because changing ImageSize empties the
        ' ImageList.
        ListView1.LargeImageList.ImageSize = New System.Drawing.Size(100, ListView1.ClientSize.Height - 10)

        '
        '   Drag & Drop fichier : Catch des Events
        '
        ListView1.OwnerDraw = True
        ListView1.Activation = ItemActivation.Standard
        ListView1.HotTracking = False
        ListView1.FullRowSelect = False

        ' There is one folder per patient. It is created first so EnumerateFiles does not throw on
        ' a new patient.
        Dim cheminDossier As String = cheminRessourcesApplication & "\ordonnances\" & identPatient
        If Not IO.Directory.Exists(cheminDossier) Then
            IO.Directory.CreateDirectory(cheminDossier)
        End If

        '  ... chargement des ordonnances déja joinses ....
        For Each fichier As String In IO.Directory.EnumerateFiles(cheminDossier)
            addItemToList(fichier)
        Next
    End Sub
    '
    '
    Public Sub addItemToList(nomFichierComplet As String)
        Dim fichierImage As Image = Teleservices.ImprimanteUtil.creerApercuPDF(nomFichierComplet)
        ImageList1.Images.Add(fichierImage)
        listeFichiers.Add(nomFichierComplet)
        ' The ImageList and listeFichiers only grow, and deletion removes neither the thumbnail
        ' nor the image index. Existing ImageIndex values therefore stay valid after a delete.
        Dim newItem As New ListViewItem("", ImageList1.Images.Count - 1)
        newItem.Tag = listeFichiers.Count - 1
        ListView1.Items.Add(newItem)
    End Sub

    ' Renvoie un nouveau Rectangle élargi de 5 %, conservant le même point central
    Public Function getBigRect(rect As Rectangle) As Rectangle
        ' Coefficient d'élargissement (5%)
        Dim scaleFactor As Single = 1.05F

        ' Calcul des nouvelles dimensions
        Dim newWidth As Integer = CInt(ImageList1.ImageSize.Width * scaleFactor)
        ' The enlargement is based on the ImageList size, not on the size of rect. Example: 100
        ' wide gives 105, and newX moves left by 5 \ 2 = 2 pixels.
        Dim newHeight As Integer = CInt(ImageList1.ImageSize.Height * scaleFactor)

        ' Calcul de la nouvelle position pour garder le rectangle centré
        Dim newX As Integer = rect.Left - (newWidth - ImageList1.ImageSize.Width) \ 2
        Dim newY As Integer = rect.Top - (newHeight - ImageList1.ImageSize.Height) \ 2

        ' Retourne le nouveau rectangle
        Return New Rectangle(newX, newY, newWidth, newHeight)
    End Function

    '   Dessin des items de la liste
    Private Sub ListView1_DrawItem(sender As Object, e As DrawListViewItemEventArgs) Handles ListView1.DrawItem
        ' Since OwnerDraw is on, only the thumbnail is drawn, with no label text.
        Using img As Image = ImageList1.Images(e.Item.ImageIndex)
        Dim itemRect As Rectangle = e.Bounds

        If e.Item.Selected Then
            Dim zoomedRect As Rectangle = getBigRect(itemRect)
            e.Graphics.DrawImage(img, zoomedRect)
            ' Optionnel : Dessiner un cadre autour de l'image
            Using pen As New Pen(Color.DeepSkyBlue, 2)
                e.Graphics.DrawRectangle(pen, zoomedRect)
            End Using
        Else
            ' Dessin de l'image en taille normale
            e.Graphics.DrawImage(img,
                                 itemRect.Left,
                                 itemRect.Top,
                                 ImageList1.ImageSize.Width,
                                 ImageList1.ImageSize.Height)
        End If
        End Using

        ' (Ne pas appeler DrawText() si on ne veut pas de libellé sous l’image)
        e.DrawFocusRectangle()
    End Sub


    Private Sub ListView1_ItemChecked(sender As Object, e As ItemCheckedEventArgs) Handles ListView1.ItemChecked

    End Sub

    Private Sub ListView1_DragEnter(sender As Object, e As DragEventArgs) Handles ListView1.DragEnter
        ' Vérifie que le drop est bien de type FileDrop
        If e.Data.GetDataPresent(DataFormats.FileDrop) Then
            e.Effect = DragDropEffects.Copy
        Else
            e.Effect = DragDropEffects.None
        End If
    End Sub

    Private Sub ListView1_DragDrop(sender As Object, e As DragEventArgs) Handles ListView1.DragDrop


        Dim cheminDossier As String = cheminRessourcesApplication & "\ordonnances\" & identPatient

        ' Récupère la liste des chemins de fichiers
        Dim fileDropList As String() = CType(e.Data.GetData(DataFormats.FileDrop), String())
        For Each cheminComplet As String In fileDropList

            Dim nomFichier As String = IO.Path.GetFileNameWithoutExtension(cheminComplet)
            ' Every dropped file becomes a PDF named after its base name. When that name is already
            ' taken, a suffix is added so each list entry has its own file.
            Dim nomDestination As String = cheminDossier & "\" & nomFichier & ".pdf"
            Dim numeroSuffixe As Integer = 1
            While IO.File.Exists(nomDestination)
                nomDestination = cheminDossier & "\" & nomFichier & "_" & numeroSuffixe & ".pdf"
                numeroSuffixe += 1
            End While

            Dim extensionFichier As String = IO.Path.GetExtension(cheminComplet)


            ' CAS OU LE FICHIER JOINT EST UN PDF
            If (extensionFichier.ToLower = ".pdf") Then

                ImprimanteUtil.copyToPdf17(cheminComplet, nomDestination)

                Try
                    ImprimanteUtil.convertToPdfA1A(nomDestination)
                Catch ex As Exception
                    If ex.Message.Contains("10 pages of PDF") Then
                        MessageBox.Show("Le document que vous essayez de joindre est trop grand. Vous ne pouvez pas envoyer un document de plus de 10 pages")
                    Else
                        MessageBox.Show(ex.Message)
                    End If
                    ' The copied file is removed and the remaining dropped files are still
                    ' processed, as in the unsupported-format case.
                    If IO.File.Exists(nomDestination) Then IO.File.Delete(nomDestination)
                    Continue For

                End Try
                '
                '   partie +++compression
                '
                Dim fichier As New IO.FileInfo(nomDestination)
                ' Compression runs only when the archived PDF exceeds frmPJScor.tailleMaxPJ.
                If fichier.Length > frmPJScor.tailleMaxPJ Then ImprimanteUtil.compresserPDF(nomDestination)

                '
                '   FIN compression  ++++++++ ++++++++ ++++++++ ++++++++ ++++++++ ++++++++
                '
            Else

                Dim decodersInstalles() As ImageCodecInfo = ImageCodecInfo.GetImageEncoders()
                '   est ce un format d'image connu ?
                Dim verifBufferExtension As Boolean = False
                For Each codec As ImageCodecInfo In decodersInstalles
                    ' FilenameExtension is a list such as "*.BMP;*.DIB". The extension must match
                    ' one entry of the list exactly.
                    If extensionFichier <> "" AndAlso Array.IndexOf(codec.FilenameExtension.ToUpper().Split(";"c), "*" & extensionFichier.ToUpper()) >= 0 Then
                        verifBufferExtension = True
                        Exit For
                    End If
                Next
                '   OUI : est une image
                If verifBufferExtension Then
                    Dim listeImages As Object = New List(Of Image)()
                    Dim bufferImage As Bitmap = New Bitmap(cheminComplet)
                    listeImages.Add(bufferImage)
                    ImprimanteUtil.ImprPdf1A_Images(listeImages, nomDestination, 7, True)

                Else
                    MessageBox.Show("Format de fichier non supporté : " & extensionFichier)
                    Continue For
                End If


            End If

            ' on ajoute un Item a la view list 
            addItemToList(nomDestination)

        Next
    End Sub

    '
    '
    '
    Private Sub ListView1_MouseDown(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDown
        If e.Button = MouseButtons.Left Then
            Dim clickedItem As ListViewItem = ListView1.GetItemAt(e.X, e.Y)

            ' The flag makes ItemSelectionChanged skip its forcing logic while the click toggles
            ' the item. Otherwise the handler would undo the toggle before itemSelectionne is
            ' updated.
            isManualSelection = True

            If clickedItem IsNot Nothing Then
                ' Inverser l'état de sélection de l'item cliqué
                clickedItem.Selected = Not clickedItem.Selected

                If clickedItem.Selected Then
                    itemSelectionne = clickedItem.Index
                End If

                ' Met à jour uniquement la zone de l'item cliqué
                Dim rect As Rectangle = getBigRect(clickedItem.Bounds)
                ListView1.Invalidate(rect)
            Else
                ' Clic dans le vide : on désélectionne tout
                ListView1.SelectedIndices.Clear()
                ListView1.Invalidate() ' Redessine tout
                itemSelectionne = -1
            End If

            isManualSelection = False
        End If
    End Sub

    '
    '
    '
    Private Sub ListView1_ItemSelectionChanged(sender As Object, e As ListViewItemSelectionChangedEventArgs) Handles ListView1.ItemSelectionChanged
        ' Empêcher l'événement de la sélection de réaliser la sélection
        If isManualSelection Then
            Return
        Else
            ' Vérifie si l'item cliqué est celui sélectionné
            If itemSelectionne = e.ItemIndex Then
                e.Item.Selected = True
            Else
                ' Le forcer à rester non sélectionné après l'événement
                e.Item.Selected = False
            End If
        End If
    End Sub

    '
    '
    '
    Private Sub ListView1_MouseDoubleClick(sender As Object, e As MouseEventArgs) Handles ListView1.MouseDoubleClick
        Dim clickedItem As ListViewItem = ListView1.GetItemAt(e.X, e.Y)
        If clickedItem IsNot Nothing Then
            ' On ouvre le fichier PDF avec le lecteur par défaut
            Process.Start(New ProcessStartInfo(listeFichiers(clickedItem.Tag)) With {.UseShellExecute = True})
        End If
    End Sub

    '
    '
    '
    Private Sub ListView1_KeyDown(sender As Object, e As KeyEventArgs) Handles ListView1.KeyDown
        If itemSelectionne >= 0 AndAlso e.KeyCode = Keys.Delete Then
            Dim indexFichier As Integer = CInt(ListView1.Items(itemSelectionne).Tag)
            Dim nomFichier As String = listeFichiers(indexFichier)
            ' If the deletion throws, the item and list stay unchanged and nothing is reported.
            Try
                ' Supprimer le fichier du disque
                If IO.File.Exists(nomFichier) Then
                    IO.File.Delete(nomFichier)
                End If
                ' Supprimer de la liste et de l'interface
                ListView1.Items.Remove(ListView1.Items(itemSelectionne))
                listeFichiers.RemoveAt(indexFichier)
                ' Recaler les index des fichiers suivants
                For Each item As ListViewItem In ListView1.Items
                    ' Each item's Tag is its index in listeFichiers. Removing a path shifts every
                    ' later path down by one, so tags above the removed index must follow, or
                    ' double-click and close would open or return the wrong file.
                    If CInt(item.Tag) > indexFichier Then item.Tag = CInt(item.Tag) - 1
                Next
                ' Sélectionner l'item suivant (ou le précédent)
                If itemSelectionne < ListView1.Items.Count Then
                    ListView1.Items(itemSelectionne).Selected = True
                Else
                    itemSelectionne = -1
                End If
            Catch ex As Exception
            End Try
        End If
    End Sub

    Private Sub frmChoixOrdo_Closing(sender As Object, e As ComponentModel.CancelEventArgs) Handles MyBase.Closing
        ' Closing runs for every way of closing, not only OK. Any selected prescription is
        ' returned in ordonnanceChoisie.
        If itemSelectionne >= 0 Then
            ' Récupérer l'index du fichier sélectionné
            Dim indexFichier As Integer = CInt(ListView1.Items(itemSelectionne).Tag)
            Dim nomFichierSelectionne As String = listeFichiers(indexFichier)

            ' Retourner le nom du fichier sélectionné ou effectuer une autre action
            ordonnanceChoisie = nomFichierSelectionne
        End If
    End Sub

End Class
