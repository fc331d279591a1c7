' Turns RTF text or images into PDF files, mostly PDF/A-1A, and sends existing PDFs to a printer.
' ImprPdf1A lays RTF out page by page through an RtfPrinter onto Spire.Pdf pages.
' imprimePdfAvecMicrosoft and imprimerImage_PDF_Simple instead drive a System.Drawing
' PrintDocument aimed at the Microsoft Print to PDF printer, and their PrintPage handlers read the
' text from the module field rtfToPrint. The multi-page handler keeps one RtfPrinter across pages
' in module fields, and it needs debutImpression set to True before Print so that the first page
' initialises it. Other routines convert, compress, preview or print PDFs, and the pixel/twip
' wrappers at the end supply the unit conversions.
Imports Spire.Pdf
Imports Spire.Pdf.Conversion
Imports Spire.Pdf.Print
Imports System.IO
Imports System.Runtime.InteropServices
Imports System.Windows.Forms.PropertyGrid
Imports VB6 = Microsoft.VisualBasic.Compatibility.VB6

Public Module ImprimanteUtil

    ' Définir les constantes
    Private Const WM_USER As Integer = &H400
    ''' <summary>
    ''' EM_FORMATRANGE is 0x400 + 57 = 0x439, the rich edit message that formats a character range
    ''' onto a device context; FORMATRANGE below is its parameter block.
    ''' </summary>
    Private Const EM_FORMATRANGE As Integer = WM_USER + 57

    ' Définir les structures
    <StructLayout(LayoutKind.Sequential)>
    Private Structure CHARRANGE
        ''' <summary>
        ''' cpMin and cpMax bound the character range to format, as in the Win32 CHARRANGE.
        ''' </summary>
        Public cpMin As Integer
        Public cpMax As Integer
    End Structure

    ''' <summary>
    ''' Sequential layout keeps the fields in declaration order, so the structure matches the Win32
    ''' FORMATRANGE when marshalled: two device contexts, the render rectangle, the page rectangle,
    ''' then the character range.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure FORMATRANGE
        Public hdc As IntPtr
        Public hdcTarget As IntPtr
        Public rc As ImprimanteUtil.RECT
        Public rcPage As ImprimanteUtil.RECT
        Public chrg As ImprimanteUtil.CHARRANGE
    End Structure

    ''' <summary>
    ''' Edges are kept in Left, Top, Right, Bottom order, as the Win32 RECT expects.
    ''' </summary>
    <StructLayout(LayoutKind.Sequential)>
    Private Structure RECT
        Public Left As Integer
        Public Top As Integer
        Public Right As Integer
        Public Bottom As Integer
    End Structure

    ' Constants 
    ' One inch is equal to 1440 TWIPS.

    Private Const anInch As Double = 14.4
    ''' <summary>
    ''' With 1440 twips per inch and 25.4 mm per inch, one millimetre is about 56.7 twips, and
    ''' coeff_twips_mm is its reciprocal. For example, 10 mm × 56.7 = 567 twips, and 567 ×
    ''' coeff_twips_mm gives back 10 mm.
    ''' </summary>
    Public Const coeff_mm_twips As Double = 56.7
    Public Const coeff_twips_mm As Double = 1 / coeff_mm_twips





    ''' <summary>
    ''' Binds the ANSI SendMessageA from user32 with every argument as a 32-bit Integer; the body is
    ''' empty because the attribute supplies the implementation.
    ''' </summary>
    <DllImport("user32", EntryPoint:="SendMessageA", ExactSpelling:=True, CharSet:=CharSet.Ansi, SetLastError:=True)>
    Private Function SendMessageImpr(ByVal hWnd As Integer, ByVal wMsg As Integer, ByVal wParam As Integer, ByVal lParam As Integer) As Integer

    End Function


    ''' <summary>
    ''' Module-wide drawing state shared by the printing routines. printerBrush is reset from
    ''' printerPen.Brush at the start of each Microsoft Print to PDF job, and ImprPdf1A copies
    ''' printerY into its RtfPrinter.
    ''' </summary>
    Public printerX As Integer
    Public printerY As Integer
    Public printerFont As Font
    Public printerClBrush As clBrush
    Public printerBrush As Brush
    Public printerPen As Pen = Pens.Black
    Public iSauvePositionY As Integer

    ''' <summary>
    ''' Page description in twips; getDefaultImprimante fills only the paper size and the four
    ''' margins, and leaves the other fields at their defaults.
    ''' </summary>
    Structure TypeImprimante
        Dim NomSection As String
        Dim num As Short
        Dim nom As String
        Dim FontName As String
        Dim FontSize As Short
        Dim HauteurPapier As Integer
        Dim LargeurPapier As Integer
        Dim MargeHaut As Integer
        Dim MargeBas As Integer
        Dim MargeGauche As Integer
        Dim MargeDroite As Integer
        Dim color As Short
        Dim PaperBin As Short
        Dim qualite As Short
        Dim zoom As Single
        Dim orientation As Short
        Dim ScaleLeft As Single
        Dim ScaleTop As Single
        Dim ScaleWidth As Single
        Dim ScaleHeight As Single
        Dim Largeur As Integer
        Dim hauteur As Integer
    End Structure

    Public FlgOrdoDuplicata1page As Boolean = False

    ''' <summary>
    ''' Reads the page and margin rectangles of the current print event and passes each through the
    ''' pixel-to-twip wrappers. The bottom and right margins are the gap between the page edge and
    ''' the margin rectangle: for a page height of 1169 and a MarginBounds.Bottom of 1069, 100 units
    ''' are converted, giving 1500 twips at 15 twips per pixel.
    ''' </summary>
    Function getDefaultImprimante(ev As System.Drawing.Printing.PrintPageEventArgs) As TypeImprimante

        Dim aRetour As New TypeImprimante()

        aRetour.HauteurPapier = _PixelsToTwipsY(ev.PageBounds.Height)  'device height
        aRetour.LargeurPapier = _PixelsToTwipsX(ev.PageBounds.Width) 'device width
        aRetour.MargeGauche = _PixelsToTwipsX(ev.MarginBounds.Left) 'marge gauche
        aRetour.MargeBas = _PixelsToTwipsY(ev.PageBounds.Height - ev.MarginBounds.Bottom)  'marge bas
        aRetour.MargeDroite = _PixelsToTwipsX(ev.PageBounds.Width - ev.MarginBounds.Right)  'marge droite
        aRetour.MargeHaut = _PixelsToTwipsY(ev.MarginBounds.Top) 'marge haute
        Return aRetour

    End Function

    ''' <summary>
    ''' Text handed from the public entry points to the PrintPage handlers, which cannot receive it
    ''' through their event signature.
    ''' </summary>
    Private rtfToPrint As String = ""

    ''' <summary>
    ''' Must be True when a print job starts, so that PrintPageHandler builds a fresh RtfPrinter on
    ''' the first page; the handler clears it afterwards.
    ''' </summary>
    Public debutImpression As Boolean = True
    ''' <summary>
    ''' Carries layout state from one PrintPage call to the next within the same job.
    ''' </summary>
    Private rtfPrinterRtfImpression As RtfPrinter
    ''' <summary>
    ''' Handles one page of the RTF job. The first call creates the shared RtfPrinter and
    ''' initialises it from rtfToPrint. Every call then sets the vertical start to the top of the
    ''' printable bounds in twips and lets imprRTF draw through clImpressionStandard, which wraps
    ''' the event arguments.
    ''' </summary>
    Private Sub PrintPageHandler(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)


        Dim graphs As System.Drawing.Graphics = ev.Graphics
        Dim imprimante As TypeImprimante = getDefaultImprimante(ev)
        Dim clImpr As New clImpressionStandard()
        clImpr.ev = ev
        Dim premierePage As Boolean = debutImpression
        If debutImpression Then
            rtfPrinterRtfImpression = New RtfPrinter()
            rtfPrinterRtfImpression.initialiserImpressionRTF(clImpr, rtfToPrint, SystemFonts.DefaultFont, False)
            debutImpression = False
        End If

        rtfPrinterRtfImpression.printerY = _PixelsToTwipsY(clImpr.getBounds().Top)

        ' On later pages, the entries of the h table from the index held in h(0) through the last
        ' one are shifted by hauteurHeader before drawing.
        If Not premierePage Then
            Dim iligneNouvellePage As Integer
            iligneNouvellePage = rtfPrinterRtfImpression.optionsImpressionRTFActuelles.h(0)
            For iligneNouvellePage = iligneNouvellePage To rtfPrinterRtfImpression.optionsImpressionRTFActuelles.h.Length - 1
                rtfPrinterRtfImpression.optionsImpressionRTFActuelles.h(iligneNouvellePage) = rtfPrinterRtfImpression.optionsImpressionRTFActuelles.h(iligneNouvellePage) + rtfPrinterRtfImpression.hauteurHeader
            Next
        End If

        ' Cleared before every page, matching the reset in ImprPdf1A.
        rtfPrinterRtfImpression.max = 0
        rtfPrinterRtfImpression.imprRTF(clImpr, SystemFonts.DefaultFont)


    End Sub

    ''' <summary>
    ''' Loads the RTF with Spire.Doc and renders it to bitmaps. Encoding.ASCII turns any character
    ''' above 127 into '?', so non-ASCII text survives only if it arrives as RTF escapes.
    ''' </summary>
    Public Function RenderToBitmap(ByVal rtfText As String) As Image()
        Dim bytes As Byte() = System.Text.Encoding.ASCII.GetBytes(rtfText)
        Dim stream As New MemoryStream(bytes)

        Dim doc As New Spire.Doc.Document()
        doc.LoadRtf(stream)

        Dim images As Image() = doc.SaveToImages(Spire.Doc.Documents.ImageType.Bitmap)

        Return images
    End Function

    ''' <summary>
    ''' Builds one section of 595 × 842 point pages with zero margins, adding one page per image in
    ''' list order. It saves the file, then rewrites that same path as PDF/A-1A through
    ''' PdfStandardsConverter.
    ''' </summary>
    Public Sub ImprPdf1A_Images(lImg As List(Of Image), cheminPdf As String, Optional compression As Integer = 7, Optional utiliseDrawImage As Boolean = False)
        'Instantiate a PdfDocument object
        Dim doc As New PdfNewDocument

        'créer un pdf 1A
        doc.Conformance = PdfConformanceLevel.Pdf_A1A

        'Configure compression
        doc.PageSettings.SetMargins(0)
        doc.CompressionLevel = compression


        doc.PageSettings.Size = New SizeF(595, 842)

        'Add a section and a page
        Dim sct As PdfSection = doc.Sections.Add()


        For Each img In lImg
            'Add a page
            Dim page As PdfPageBase
            page = sct.Pages.Add()
            page.BackgroudOpacity = 1
            ' With utiliseDrawImage, each side of the image is clamped to the page and the result
            ' is centred. A 400 × 300 image on a 595 × 842 page gets offsets of 97.5 and 271; a
            ' 700-wide image is clamped to 595, which gives a horizontal offset of 0.
            If utiliseDrawImage Then
                Dim largeAdapter As Single = img.Width
                If largeAdapter > page.Size.Width Then largeAdapter = page.Size.Width
                Dim longueurAdapter As Single = img.Height
                If longueurAdapter > page.Size.Height Then longueurAdapter = page.Size.Height

                Dim decalageX As Single = (page.Size.Width - largeAdapter) / 2
                Dim decalageY As Single = (page.Size.Height - longueurAdapter) / 2

                page.BackgroundRegion = New RectangleF(decalageX, decalageY, largeAdapter, longueurAdapter)
                page.BackgroundImage = img
            Else
                page.BackgroundImage = img
            End If
        Next

        'Save to file
        doc.Save(cheminPdf)

        'Instantiate a PdfStandardsConverter object with the source PDF file
        Dim converter As New PdfStandardsConverter(cheminPdf)

        'Convert to PDF/A-1a document
        converter.ToPdfA1A(cheminPdf)


    End Sub

    ''' <summary>
    ''' Loads the PDF, renders its first page (index 0) to an image, and closes the document before
    ''' returning the image.
    ''' </summary>
    Public Function creerApercuPDF(cheminPdf As String) As Image
        Dim pdf As New PdfDocument
        pdf.LoadFromFile(cheminPdf)
        Dim lImage As Image = pdf.SaveAsImage(0, 120, 160)
        pdf.Close()
        Return lImage
    End Function
    ''' <summary>
    ''' Wraps a single image in a one-item list, so it goes through ImprPdf1A_Images with the
    ''' default compression and background mode.
    ''' </summary>
    Public Sub ImprPdf1A_Image(img As Image, cheminPdf As String)
        ImprPdf1A_Images({img}.ToList(), cheminPdf)
    End Sub

    ''' <summary>
    ''' Sends the PDF to the printer named in settingsInit; only PrinterName is carried over into
    ''' the Spire print settings.
    ''' </summary>
    Sub printPDF(pdfPath As String, ByRef settingsInit As Printing.PrinterSettings)
        Dim doc As PdfDocument = New PdfDocument()
        doc.LoadFromFile(pdfPath)
        ' Instantiate a PdfPrintSettings object
        Dim printSetup As PdfPrintSettings = New PdfPrintSettings()
        printSetup.PrinterName = settingsInit.PrinterName
        doc.Print(printSetup)
        doc.Close()

    End Sub
    ''' <summary>
    ''' Draws the RTF onto A4 PDF pages with an RtfPrinter and clImpressionSpirePDF, then rewrites
    ''' the file as PDF/A-1A. The margins are read from rtfSansCommentaires after
    ''' supprimerCommentaires has processed it, while initialiserImpressionRTF receives the
    ''' untouched rtfTexte.
    ''' </summary>
    Public Sub ImprPdf1A(rtfTexte As String, cheminPdf As String)

        Dim printerRtf As New RtfPrinter
        Dim codepagesToUse As System.Drawing.Color()

        Dim rtfSansCommentaires As String = rtfTexte
        RtfPrinter.supprimerCommentaires(rtfSansCommentaires, True, False, 0)
        Dim rtf As RtfPrinter.structureRtf = RtfPrinter.getInfosRtf(rtfSansCommentaires, codepagesToUse)


        Dim imprimante As TypeImprimante


        Dim docPdf As PdfNewDocument = New PdfNewDocument
        docPdf.Conformance = PdfConformanceLevel.Pdf_A1A

        ' RTF margins are used only when both Width and Height are positive; otherwise a uniform
        ' margin of 70 is set. Each value is divided by 842/595 ≈ 1.415, converted from twips to
        ' pixels and reduced by 6. For example, 1440 twips becomes about 1017.6 twips, which is
        ' about 67.8 pixels at 15 twips per pixel, so the margin is about 61.8.
        If rtf.marges.Width > 0 And rtf.marges.Height > 0 Then
            Dim testTopTwips As Integer = _TwipsToPixelsX(rtf.marges.X)
            Dim ratioTwipPixel As Single = 842 / 595 'rapport hauteur / largeur de la page
            docPdf.PageSettings.SetMargins(_TwipsToPixelsX(rtf.marges.X / ratioTwipPixel) - 6, _TwipsToPixelsY(rtf.marges.Y / ratioTwipPixel) - 6, _TwipsToPixelsX(rtf.marges.Width / ratioTwipPixel) - 6, _TwipsToPixelsY(rtf.marges.Height / ratioTwipPixel) - 6)
        Else
            docPdf.PageSettings.SetMargins(70)
        End If

        docPdf.PageSettings.Size = New SizeF(595, 842)

        Dim sectPDF = docPdf.Sections.Add()
        Dim impressionPdf As New clImpressionSpirePDF()
        printerRtf.printerY = printerY

        Dim debutImpressionPDF As Boolean = True

        ' Each pass adds a new page and clears nextPage; the loop repeats only if nextPage has
        ' become True again during imprRTF.
        Do

            ' Caps output at ten pages. When an eleventh page would be added, a warning is shown,
            ' and the ten pages already drawn are still saved and converted.
            If sectPDF.Pages.Count = 10 Then
                structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Vous avez dépassé la maximum de page (10), les pages suivantes ne seront pas imprimées", PopupErreurType.popAvertissement, "")
                Exit Do
            End If

            Dim pagePdf = sectPDF.Pages.Add()
            impressionPdf.page = pagePdf
            impressionPdf.nextPage = False
            'Impression de la page
            If debutImpressionPDF Then
                printerRtf.initialiserImpressionRTF(impressionPdf, rtfTexte, System.Drawing.SystemFonts.DefaultFont)
                debutImpressionPDF = False
            Else
                ' From the second page on, the h table gets the same header shift as in
                ' PrintPageHandler instead of a new initialisation.
                Dim iligneNouvellePage As Integer
                iligneNouvellePage = printerRtf.optionsImpressionRTFActuelles.h(0)
                For iligneNouvellePage = iligneNouvellePage To printerRtf.optionsImpressionRTFActuelles.h.Length - 1
                    printerRtf.optionsImpressionRTFActuelles.h(iligneNouvellePage) = printerRtf.optionsImpressionRTFActuelles.h(iligneNouvellePage) + printerRtf.hauteurHeader
                Next
            End If
            ' Every page, the first included, starts drawing at Y = 0, overriding the value copied
            ' from the module's printerY.
            printerRtf.printerY = 0
            printerRtf.max = 0  'remise à 0 pour ne pas bloquer la ligne
            printerRtf.imprRTF(impressionPdf, System.Drawing.SystemFonts.DefaultFont)
            'fin de l'impression de la page
        Loop While impressionPdf.nextPage

        'sauvegarde du pdf
        docPdf.Save(cheminPdf)

        Dim converter As New PdfStandardsConverter(cheminPdf)

        'Convert to PDF/A-1a document
        converter.ToPdfA1A(cheminPdf)

    End Sub

    ''' <summary>
    ''' Utilise SPIRE.PDF pour changer le format pdf
    ''' </summary>
    ''' <param name="cheminPdf"></param>
    ''' <param name="cheminPdfOut"></param>
    Public Sub copyToPdf17(cheminPdf As String, cheminPdfOut As String)
        ' Only the version flag is changed: cheminPdf is read and the result is written to
        ' cheminPdfOut.
        Dim doc = New PdfDocument
        doc.LoadFromFile(cheminPdf)
        doc.FileInfo.Version = PdfVersion.Version1_7
        doc.SaveToFile(cheminPdfOut)
        doc.Close()
    End Sub


    ''' <summary>
    ''' Utilise SPIRE.PDF pour convertir en format pdf
    ''' </summary>
    ''' <param name="cheminPdf"></param>
    Public Sub convertToPdfA1A(cheminPdf As String)
        ' Converts in place, with the same path as both source and destination.
        Dim converter As PdfStandardsConverter = New PdfStandardsConverter(cheminPdf)
        converter.ToPdfA1A(cheminPdf)
    End Sub

    ''' <summary>
    ''' Tries to compress every image on every page and raises the compression level. It writes to a
    ''' side file named by appending "2" to the path (report.pdf becomes report.pdf2), replaces the
    ''' original with it, and finally converts the result to PDF/A-1A in place.
    ''' </summary>
    Sub compresserPDF(cheminPdf As String)

        'Load the Pdf document
        Dim doc As New PdfDocument
        doc.LoadFromFile(cheminPdf)

        'Compress images in pdf
        For Each page As PdfPageBase In doc.Pages
            Dim count As Integer = page.ImagesInfo.Count()
            For i As Integer = 0 To count - 1
                ' The outcome of TryCompressImage does not change the flow; an image that cannot
                ' be compressed stays as it is.
                If page.TryCompressImage(i) Then
                    i = i
                Else
                    i = i
                End If

            Next
        Next
        doc.CompressionLevel = PdfCompressionLevel.Best

        'Save to file
        doc.SaveToFile(cheminPdf & "2", FileFormat.PDF)

        ' The document is closed before the original file is deleted and the side file is moved
        ' into its place.
        doc.Close()
        File.Delete(cheminPdf)
        File.Move(cheminPdf & "2", cheminPdf)

        convertToPdfA1A(cheminPdf)

    End Sub

    Sub essaisConversion()
    End Sub

    ''' <summary>
    ''' Returns True whenever ImprPdf1A completes without throwing; failures surface as exceptions,
    ''' not as False.
    ''' </summary>
    Public Function imprimerRTF_PDF_Simple(rtfTexte As String, cheminPdf As String) As Boolean
        essaisConversion()

        ImprPdf1A(rtfTexte, cheminPdf)

        Return True
    End Function

    ''' <summary>
    ''' Prints the RTF through the Microsoft Print to PDF printer into cheminPdf. PrintPageHandler
    ''' picks the text up from rtfToPrint, and debutImpression is reset so that its first call
    ''' initialises a new RtfPrinter.
    ''' </summary>
    Public Sub imprimePdfAvecMicrosoft(rtfTexte As String, cheminPdf As String)

        printerBrush = printerPen.Brush
        rtfToPrint = rtfTexte

        Dim printDoc As Drawing.Printing.PrintDocument = New Drawing.Printing.PrintDocument
        printDoc.PrinterSettings = New System.Drawing.Printing.PrinterSettings

        With printDoc.PrinterSettings
            .PrinterName = "Microsoft Print to PDF"
            .PrintFileName = cheminPdf
            .PrintToFile = True
        End With

        ' Margins are in hundredths of an inch, so 70 gives 0.7 inch on every side.
        Dim unMargin = New System.Drawing.Printing.Margins(70, 70, 70, 70)

        printDoc.DefaultPageSettings.Margins = unMargin

        ' If that printer is not installed, the settings are invalid and only a warning is shown;
        ' no file is produced.
        If printDoc.PrinterSettings.IsValid Then

            debutImpression = True

            ' The handler is attached only for the duration of the Print call and detached
            ' afterwards.
            AddHandler printDoc.PrintPage, AddressOf PrintPageHandler
            printDoc.Print()
            RemoveHandler printDoc.PrintPage, AddressOf PrintPageHandler

            Threading.Thread.Sleep(1000)

        Else
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Microsoft Print to PDF pas disponible !", PopupErreurType.popAvertissement, "")
        End If

    End Sub

    ''' <summary>
    ''' Draws the page as an image through imprImage, using a fresh RtfPrinter on each call, so
    ''' nothing is carried between pages.
    ''' </summary>
    Private Sub PrintPageHandlerImage(ByVal sender As Object, ByVal ev As System.Drawing.Printing.PrintPageEventArgs)
        Dim imprimante As TypeImprimante = getDefaultImprimante(ev)
        Dim imprimanteRtf As New RtfPrinter
        Dim clImpr As New clImpressionStandard()
        clImpr.ev = ev
        imprimanteRtf.imprImage(clImpr, rtfToPrint)
    End Sub

    ''' <summary>
    ''' Follows the same flow as imprimePdfAvecMicrosoft, but with half-inch margins (50 hundredths)
    ''' and the image handler. It returns True in every case, including when the printer is
    ''' unavailable.
    ''' </summary>
    Public Function imprimerImage_PDF_Simple(rtfTexte As String, cheminPdf As String) As Boolean
        printerBrush = printerPen.Brush
        rtfToPrint = rtfTexte

        Dim printDoc As Drawing.Printing.PrintDocument = New Drawing.Printing.PrintDocument
        printDoc.PrinterSettings = New System.Drawing.Printing.PrinterSettings

        With printDoc.PrinterSettings
            .PrinterName = "Microsoft Print to PDF"
            .PrintFileName = cheminPdf
            .PrintToFile = True
        End With

        Dim unMargin = New System.Drawing.Printing.Margins(50, 50, 50, 50)

        printDoc.DefaultPageSettings.Margins = unMargin

        If printDoc.PrinterSettings.IsValid Then

            debutImpression = True

            AddHandler printDoc.PrintPage, AddressOf PrintPageHandlerImage
            printDoc.Print()
            RemoveHandler printDoc.PrintPage, AddressOf PrintPageHandlerImage

            Threading.Thread.Sleep(1000)

        Else
            structures_publiques_generalesVB.teleservices_librairie.afficherPopUp("Microsoft Print to PDF pas disponible !", PopupErreurType.popAvertissement, "")
        End If

        Return True
    End Function


    ''' <summary>
    ''' These wrappers defer to the VB6 compatibility conversions, which depend on the screen
    ''' resolution; at 96 DPI one pixel is 15 twips, so 100 pixels become 1500 twips.
    ''' </summary>
    Public Function _PixelsToTwipsX(x As Double) As Double
        Return VB6.PixelsToTwipsX(x)
    End Function
    Public Function _PixelsToTwipsY(y As Double) As Double
        Return VB6.PixelsToTwipsY(y)
    End Function
    Public Function _TwipsToPixelsX(x As Double) As Double
        Return VB6.TwipsToPixelsX(x)
    End Function
    Public Function _TwipsToPixelsY(y As Double) As Double
        Return VB6.TwipsToPixelsY(y)
    End Function

    Public Function _TwipsPerPixelX() As Single
        Return VB6.TwipsPerPixelX()
    End Function

    Public Function _TwipsPerPixelY() As Single
        Return VB6.TwipsPerPixelY()
    End Function

    Public imprimanteChoisie As Boolean = False

End Module
