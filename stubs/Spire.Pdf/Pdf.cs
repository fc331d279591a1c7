// Stand-in for Spire.Pdf (a PDF renderer, outside code). The pages are drawn with System.Drawing on
// bitmaps (one point of the page, 1/72 inch, is two pixels) and a document is saved as a PDF whose
// pages are those bitmaps (JPEG images). A document loaded from a file reads back the pages of such a
// PDF. The PDF/A conversion keeps the file as it is. Only the members that the teleservices call.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.Drawing.Drawing2D;
using System.Drawing.Imaging;
using System.Drawing.Printing;
using System.IO;
using System.Text;
using Spire.Pdf.Graphics;

namespace Spire.Pdf
{
    public enum PdfConformanceLevel { None, Pdf_A1B, Pdf_A1A }
    public enum PdfVersion { Version1_4, Version1_7 }
    public enum PdfCompressionLevel { None = 0, BelowNormal = 3, Normal = 5, AboveNormal = 7, Best = 9 }
    public enum FileFormat { PDF }

    public class PdfPageSettings
    {
        public SizeF Size = new SizeF(595, 842);
        public float Left, Top, Right, Bottom;
        public void SetMargins(float all) { Left = Top = Right = Bottom = all; }
        public void SetMargins(float left, float top, float right, float bottom) { Left = left; Top = top; Right = right; Bottom = bottom; }
    }

    public class PdfPageBase
    {
        internal const float Echelle = 2f;
        internal readonly Bitmap Bitmap;
        public PdfCanvas Canvas { get; }
        public SizeF Size { get; }
        public float BackgroudOpacity { get; set; } = 1;
        public RectangleF BackgroundRegion { get; set; }
        public List<Image> ImagesInfo { get; } = new List<Image>();

        internal PdfPageBase(SizeF size, PdfPageSettings marges)
        {
            Size = size;
            Bitmap = new Bitmap((int)(size.Width * Echelle), (int)(size.Height * Echelle));
            using (var g = System.Drawing.Graphics.FromImage(Bitmap)) g.Clear(Color.White);
            var client = marges == null ? size : new SizeF(size.Width - marges.Left - marges.Right, size.Height - marges.Top - marges.Bottom);
            Canvas = new PdfCanvas(this, size, client, marges == null ? PointF.Empty : new PointF(marges.Left, marges.Top));
        }

        internal PdfPageBase(Bitmap page)
        {
            Bitmap = page;
            Size = new SizeF(page.Width / Echelle, page.Height / Echelle);
            Canvas = new PdfCanvas(this, Size, Size, PointF.Empty);
        }

        // Without a region, the image covers the whole page.
        public Image BackgroundImage
        {
            get { return null; }
            set
            {
                var r = BackgroundRegion.IsEmpty ? new RectangleF(PointF.Empty, Size) : BackgroundRegion;
                using (var g = System.Drawing.Graphics.FromImage(Bitmap))
                    g.DrawImage(value, r.X * Echelle, r.Y * Echelle, r.Width * Echelle, r.Height * Echelle);
                ImagesInfo.Add(value);
            }
        }

        /// <summary>
        /// Only the index is checked and nothing is recompressed, whereas Spire.Pdf recompresses
        /// the image at that index when it returns true.
        /// </summary>
        public bool TryCompressImage(int index) { return index >= 0 && index < ImagesInfo.Count; }
    }

    public class PdfSection
    {
        private readonly PdfPageSettings settings;
        internal PdfSection(PdfPageSettings s) { settings = s; Pages = new PdfSectionPageCollection(this); }
        public PdfSectionPageCollection Pages { get; }
        internal PdfPageBase NewPage() { return new PdfPageBase(settings.Size, settings); }
    }

    public class PdfSectionPageCollection : List<PdfPageBase>
    {
        private readonly PdfSection section;
        internal PdfSectionPageCollection(PdfSection s) { section = s; }
        public new PdfPageBase Add() { var p = section.NewPage(); base.Add(p); return p; }
    }

    public class PdfSectionCollection : List<PdfSection>
    {
        private readonly PdfPageSettings settings;
        internal PdfSectionCollection(PdfPageSettings s) { settings = s; }
        public new PdfSection Add() { var s = new PdfSection(settings); base.Add(s); return s; }
    }

    /// <summary>A new document made of sections of pages.</summary>
    public class PdfNewDocument
    {
        /// <summary>
        /// Conformance is never read here, so a document set to Pdf_A1B or Pdf_A1A is saved as an
        /// ordinary PDF, whereas Spire.Pdf writes a PDF/A file for these levels.
        /// </summary>
        public PdfConformanceLevel Conformance { get; set; }
        public PdfCompressionLevel CompressionLevel { get; set; } = PdfCompressionLevel.Normal;
        public PdfPageSettings PageSettings { get; } = new PdfPageSettings();
        public PdfSectionCollection Sections { get; }
        public PdfNewDocument() { Sections = new PdfSectionCollection(PageSettings); }

        public void Save(string path)
        {
            var pages = new List<Bitmap>();
            foreach (var s in Sections) foreach (var p in s.Pages) pages.Add(p.Bitmap);
            FichierPdf.Ecrire(path, pages, CompressionLevel);
        }
    }

    public class PdfDocumentInformation { public PdfVersion Version { get; set; } = PdfVersion.Version1_4; }

    /// <summary>A PDF read from a file: the pages that this stand-in wrote.</summary>
    public class PdfDocument
    {
        public List<PdfPageBase> Pages { get; } = new List<PdfPageBase>();
        public PdfDocumentInformation FileInfo { get; } = new PdfDocumentInformation();
        public PdfCompressionLevel CompressionLevel { get; set; } = PdfCompressionLevel.Normal;

        public void LoadFromFile(string path)
        {
            Pages.Clear();
            foreach (var b in FichierPdf.Lire(path)) Pages.Add(new PdfPageBase(b));
        }

        public Image SaveAsImage(int index, int dpiX, int dpiY)
        {
            var p = Pages[index];
            var img = new Bitmap((int)(p.Size.Width * dpiX / 72f), (int)(p.Size.Height * dpiY / 72f));
            using (var g = System.Drawing.Graphics.FromImage(img)) g.DrawImage(p.Bitmap, 0, 0, img.Width, img.Height);
            return img;
        }

        public void SaveToFile(string path) { SaveToFile(path, FileFormat.PDF); }
        public void SaveToFile(string path, FileFormat format)
        {
            var pages = new List<Bitmap>();
            foreach (var p in Pages) pages.Add(p.Bitmap);
            FichierPdf.Ecrire(path, pages, CompressionLevel);
        }

        /// <summary>Prints the pages on the named printer, each filling the printable area.</summary>
        public void Print(Print.PdfPrintSettings settings)
        {
            int i = 0;
            using (var doc = new PrintDocument())
            {
                if (!string.IsNullOrEmpty(settings.PrinterName)) doc.PrinterSettings.PrinterName = settings.PrinterName;
                doc.PrintPage += (s, e) =>
                {
                    e.Graphics.DrawImage(Pages[i].Bitmap, e.MarginBounds);
                    i++;
                    e.HasMorePages = i < Pages.Count;
                };
                if (Pages.Count > 0) doc.Print();
            }
        }

        public void Close() { Pages.Clear(); }
    }

    /// <summary>PDF files of page images: written with one JPEG image a page, read back the same way.</summary>
    internal static class FichierPdf
    {
        internal static void Ecrire(string path, List<Bitmap> pages, PdfCompressionLevel compression)
        {
            var objets = new List<byte[]>();
            var kids = new StringBuilder();
            var jpeg = GetJpeg();
            var qualite = new EncoderParameters(1);
            // The compression level only sets the JPEG quality of the page images here, at 100
            // minus 5 per step: Normal (5) gives 75 and Best (9) gives 55. In Spire.Pdf the level
            // governs how the file's streams are compressed instead.
            qualite.Param[0] = new EncoderParameter(System.Drawing.Imaging.Encoder.Quality, 100L - 5L * (long)compression);
            // 1 catalogue, 2 arbre des pages, puis pour chaque page : page, contenu, image
            for (int i = 0; i < pages.Count; i++) kids.Append((3 + 3 * i) + " 0 R ");
            objets.Add(Ascii("<< /Type /Catalog /Pages 2 0 R >>"));
            objets.Add(Ascii("<< /Type /Pages /Kids [" + kids + "] /Count " + pages.Count + " >>"));
            for (int i = 0; i < pages.Count; i++)
            {
                float w = pages[i].Width / PdfPageBase.Echelle, h = pages[i].Height / PdfPageBase.Echelle;
                string dim = w.ToString(System.Globalization.CultureInfo.InvariantCulture) + " 0 0 " + h.ToString(System.Globalization.CultureInfo.InvariantCulture);
                objets.Add(Ascii("<< /Type /Page /Parent 2 0 R /MediaBox [0 0 " + w.ToString(System.Globalization.CultureInfo.InvariantCulture) + " " + h.ToString(System.Globalization.CultureInfo.InvariantCulture) + "] /Resources << /XObject << /Im0 " + (5 + 3 * i) + " 0 R >> >> /Contents " + (4 + 3 * i) + " 0 R >>"));
                var contenu = "q " + dim + " 0 0 cm /Im0 Do Q";
                objets.Add(Ascii("<< /Length " + contenu.Length + " >>\nstream\n" + contenu + "\nendstream"));
                byte[] image;
                using (var ms = new MemoryStream()) { pages[i].Save(ms, jpeg, qualite); image = ms.ToArray(); }
                var entete = Ascii("<< /Type /XObject /Subtype /Image /Width " + pages[i].Width + " /Height " + pages[i].Height + " /ColorSpace /DeviceRGB /BitsPerComponent 8 /Filter /DCTDecode /Length " + image.Length + " >>\nstream\n");
                var obj = new MemoryStream();
                obj.Write(entete, 0, entete.Length); obj.Write(image, 0, image.Length);
                var fin = Ascii("\nendstream"); obj.Write(fin, 0, fin.Length);
                objets.Add(obj.ToArray());
            }
            using (var f = new MemoryStream())
            {
                var offsets = new List<long>();
                // The header always says 1.4 because FileInfo.Version is never read here, whereas
                // Spire.Pdf writes the version that is set there.
                Put(f, "%PDF-1.4\n");
                for (int i = 0; i < objets.Count; i++)
                {
                    offsets.Add(f.Position);
                    Put(f, (i + 1) + " 0 obj\n"); f.Write(objets[i], 0, objets[i].Length); Put(f, "\nendobj\n");
                }
                long xref = f.Position;
                Put(f, "xref\n0 " + (objets.Count + 1) + "\n0000000000 65535 f \n");
                foreach (var o in offsets) Put(f, o.ToString("0000000000") + " 00000 n \n");
                Put(f, "trailer\n<< /Size " + (objets.Count + 1) + " /Root 1 0 R >>\nstartxref\n" + xref + "\n%%EOF\n");
                File.WriteAllBytes(path, f.ToArray());
            }
        }

        internal static List<Bitmap> Lire(string path)
        {
            var pages = new List<Bitmap>();
            var data = File.ReadAllBytes(path);
            var texte = Encoding.GetEncoding("ISO-8859-1").GetString(data);
            int pos = 0;
            while ((pos = texte.IndexOf("/Filter /DCTDecode /Length ", pos, StringComparison.Ordinal)) >= 0)
            {
                pos += "/Filter /DCTDecode /Length ".Length;
                int fin = texte.IndexOf(' ', pos);
                int longueur = int.Parse(texte.Substring(pos, fin - pos));
                int debut = texte.IndexOf("stream\n", fin, StringComparison.Ordinal) + "stream\n".Length;
                using (var ms = new MemoryStream(data, debut, longueur))
                    pages.Add(new Bitmap(Image.FromStream(ms)));
                pos = debut + longueur;
            }
            return pages;
        }

        private static ImageCodecInfo GetJpeg()
        {
            foreach (var c in ImageCodecInfo.GetImageEncoders()) if (c.FormatID == ImageFormat.Jpeg.Guid) return c;
            return null;
        }
        private static byte[] Ascii(string s) { return Encoding.ASCII.GetBytes(s); }
        private static void Put(Stream f, string s) { var b = Ascii(s); f.Write(b, 0, b.Length); }
    }
}

namespace Spire.Pdf.Print
{
    public class PdfPrintSettings { public string PrinterName { get; set; } }
}

namespace Spire.Pdf.Conversion
{
    /// <summary>The PDF/A conversion: the stand-in's PDF is kept as it is, copied to the target.</summary>
    public class PdfStandardsConverter
    {
        private readonly string source;
        public PdfStandardsConverter(string path) { source = path; }
        public void ToPdfA1A(string path)
        {
            if (!string.Equals(Path.GetFullPath(source), Path.GetFullPath(path), StringComparison.Ordinal)) File.Copy(source, path, true);
        }
    }
}

namespace Spire.Pdf.Graphics
{
    public enum PdfSubSuperScript { None, SuperScript, SubScript }
    public class PdfStringFormat { public PdfSubSuperScript SubSuperScript { get; set; } }
    public class PdfTrueTypeFont
    {
        internal readonly Font Font;
        public PdfTrueTypeFont(Font font) { Font = font; }
    }
    public abstract class PdfBrush { internal abstract Brush Brush { get; } }
    public class PdfSolidBrush : PdfBrush
    {
        private readonly SolidBrush brush;
        public PdfSolidBrush(Color color) { brush = new SolidBrush(color); }
        internal override Brush Brush { get { return brush; } }
    }
    public class PdfPen
    {
        internal readonly Pen Pen;
        public PdfPen(Color color) { Pen = new Pen(color, 1); }
        public float Width { get { return Pen.Width; } set { Pen.Width = value; } }
    }
    public class PdfImage
    {
        internal Image Image;
        public static PdfImage FromImage(Image image) { return new PdfImage { Image = image }; }
    }
    public class PdfGraphicsState { internal GraphicsState State; }

    /// <summary>The drawing surface of a page, in points from the top left of its client area.</summary>
    public class PdfCanvas
    {
        private readonly PdfPageBase page;
        private readonly System.Drawing.Graphics g;
        public SizeF Size { get; }
        public SizeF ClientSize { get; }

        internal PdfCanvas(PdfPageBase p, SizeF size, SizeF client, PointF origine)
        {
            page = p; Size = size; ClientSize = client;
            g = System.Drawing.Graphics.FromImage(p.Bitmap);
            g.PageUnit = GraphicsUnit.Pixel;
            g.ScaleTransform(PdfPageBase.Echelle, PdfPageBase.Echelle);
            g.TranslateTransform(origine.X, origine.Y);
            g.TextRenderingHint = System.Drawing.Text.TextRenderingHint.AntiAlias;
        }

        // a font given in points is drawn at its size in points of the page
        private static Font EnPoints(PdfTrueTypeFont f) { return new Font(f.Font.FontFamily, f.Font.SizeInPoints, f.Font.Style, GraphicsUnit.Pixel); }
        private static float Decalage(PdfTrueTypeFont f, PdfStringFormat format)
        {
            if (format == null) return 0;
            if (format.SubSuperScript == PdfSubSuperScript.SuperScript) return -f.Font.SizeInPoints / 3;
            if (format.SubSuperScript == PdfSubSuperScript.SubScript) return f.Font.SizeInPoints / 3;
            return 0;
        }

        public void DrawString(string s, PdfTrueTypeFont font, PdfBrush brush, RectangleF layout)
        {
            using (var f = EnPoints(font)) g.DrawString(s, f, brush.Brush, layout);
        }
        public void DrawString(string s, PdfTrueTypeFont font, PdfBrush brush, float x, float y) { DrawString(s, font, brush, x, y, null); }
        public void DrawString(string s, PdfTrueTypeFont font, PdfBrush brush, float x, float y, PdfStringFormat format)
        {
            using (var f = EnPoints(font)) g.DrawString(s, f, brush.Brush, x, y + Decalage(font, format));
        }
        public void DrawString(string s, PdfTrueTypeFont font, PdfBrush brush, PointF point) { DrawString(s, font, brush, point.X, point.Y, null); }
        public void DrawString(string s, PdfTrueTypeFont font, PdfBrush brush, PointF point, PdfStringFormat format) { DrawString(s, font, brush, point.X, point.Y, format); }
        public void DrawImage(PdfImage image, float x, float y, float width, float height) { g.DrawImage(image.Image, x, y, width, height); page.ImagesInfo.Add(image.Image); }
        public void DrawLine(PdfPen pen, float x1, float y1, float x2, float y2) { g.DrawLine(pen.Pen, x1, y1, x2, y2); }
        public void DrawRectangle(PdfPen pen, RectangleF rect) { g.DrawRectangle(pen.Pen, rect.X, rect.Y, rect.Width, rect.Height); }
        public PdfGraphicsState Save() { return new PdfGraphicsState { State = g.Save() }; }
        public void Restore(PdfGraphicsState state) { g.Restore(state.State); }
        public void TranslateTransform(float dx, float dy) { g.TranslateTransform(dx, dy); }
        public void RotateTransform(float angle, PointF point)
        {
            g.TranslateTransform(point.X, point.Y); g.RotateTransform(angle); g.TranslateTransform(-point.X, -point.Y);
        }
    }
}
