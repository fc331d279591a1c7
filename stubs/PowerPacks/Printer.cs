// Stand-in for the Visual Basic Power Packs Printer (Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6),
// which is not to be had here. A printer is a device: this plain stand-in draws what the code prints (Print, Line,
// CurrentX/CurrentY and TextWidth/TextHeight in twips, Font, Orientation, NewPage, EndDoc) onto A4 pages with
// System.Drawing, and writes each page as a PNG file into the folder named by the appSettings key "PrinterFolder"
// of the program's .config (by default a "Printer" folder beside the program).
// As with VB6's single Printer object, every instance draws on the one device's current document.
using System;
using System.Configuration;
using System.Drawing;
using System.Drawing.Imaging;
using System.IO;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.PowerPacks.Printing.Compatibility.VB6
{
    public class Printer
    {
        const float PageWidthTwips = 11906f, PageHeightTwips = 16838f;   // A4
        const float Dpi = 96f;

        static readonly object device = new object();
        static Font font = new Font("Arial", 10f);
        static short orientation = 1;
        static float currentX, currentY;
        static Bitmap page;
        static Graphics graphics;
        static string document;
        static int pageNumber;

        public Font Font
        {
            get { return font; }
            set { lock (device) font = value; }
        }

        // 1 portrait, 2 landscape.
        public short Orientation
        {
            get { return orientation; }
            set { lock (device) orientation = value; }
        }

        public float CurrentX
        {
            get { return currentX; }
            set { currentX = value; }
        }

        public float CurrentY
        {
            get { return currentY; }
            set { currentY = value; }
        }

        public float Width { get { return orientation == 2 ? PageHeightTwips : PageWidthTwips; } }
        public float Height { get { return orientation == 2 ? PageWidthTwips : PageHeightTwips; } }

        public float TextWidth(string Text)
        {
            lock (device) return Measure(Text).Width;
        }

        public float TextHeight(string Text)
        {
            lock (device) return Measure(Text).Height;
        }

        // Prints the text at CurrentX/CurrentY and moves to the start of the next line; a line that does not fit
        // goes onto a new page.
        public void Print(params object[] args)
        {
            lock (device)
            {
                string text = "";
                foreach (var a in args) text += Conversions.ToString(a);
                SizeF size = Measure(text);
                if (page != null && currentY + size.Height > Height && currentY > 0) NextPage();
                Graphics g = PageGraphics();
                g.DrawString(text, font, Brushes.Black, Px(currentX), Px(currentY), StringFormat.GenericTypographic);
                currentX = 0;
                currentY += size.Height;
            }
        }

        // A line, or with Box a rectangle (filled with Fill), from (X1, Y1) to (X2, Y2) in the VB colour Color;
        // a Relative point is an offset from the current position.
        public void Line(bool RelativeStart, float X1, float Y1, bool RelativeEnd, float X2, float Y2, int Color, bool Box, bool Fill)
        {
            lock (device)
            {
                if (RelativeStart) { X1 += currentX; Y1 += currentY; }
                if (RelativeEnd) { X2 += X1; Y2 += Y1; }
                Graphics g = PageGraphics();
                Color c = ColorTranslator.FromOle(Color);
                if (Box)
                {
                    var r = RectangleF.FromLTRB(Px(Math.Min(X1, X2)), Px(Math.Min(Y1, Y2)), Px(Math.Max(X1, X2)), Px(Math.Max(Y1, Y2)));
                    if (Fill)
                        using (var b = new SolidBrush(c)) g.FillRectangle(b, r);
                    else
                        using (var p = new Pen(c)) g.DrawRectangle(p, r.X, r.Y, r.Width, r.Height);
                }
                else
                    using (var p = new Pen(c)) g.DrawLine(p, Px(X1), Px(Y1), Px(X2), Px(Y2));
                currentX = X2;
                currentY = Y2;
            }
        }

        // Ends the current page (a blank one if nothing was drawn) and starts the next.
        public void NewPage()
        {
            lock (device)
            {
                PageGraphics();
                NextPage();
            }
        }

        // Ends the document: its last page is written if anything was drawn on it.
        public void EndDoc()
        {
            lock (device)
            {
                if (page != null) WritePage();
                document = null;
                pageNumber = 0;
                currentX = 0;
                currentY = 0;
            }
        }

        static void NextPage()
        {
            WritePage();
            currentX = 0;
            currentY = 0;
        }

        Graphics PageGraphics()
        {
            if (page != null) return graphics;
            if (document == null) document = DateTime.Now.ToString("yyyyMMdd-HHmmss-fff");
            pageNumber++;
            int w = (int)Math.Round(Width / 1440f * Dpi), h = (int)Math.Round(Height / 1440f * Dpi);
            page = new Bitmap(w, h);
            page.SetResolution(Dpi, Dpi);
            graphics = Graphics.FromImage(page);
            graphics.Clear(System.Drawing.Color.White);
            return graphics;
        }

        static void WritePage()
        {
            string folder = ConfigurationManager.AppSettings["PrinterFolder"];
            if (string.IsNullOrEmpty(folder)) folder = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "Printer");
            Directory.CreateDirectory(folder);
            graphics.Dispose();
            page.Save(Path.Combine(folder, document + "-" + pageNumber.ToString("000") + ".png"), ImageFormat.Png);
            page.Dispose();
            page = null;
            graphics = null;
        }

        // Twips to the page's pixels.
        static float Px(float twips) { return twips * Dpi / 1440f; }

        static SizeF Measure(string text)
        {
            using (var b = new Bitmap(1, 1))
            {
                b.SetResolution(Dpi, Dpi);
                using (Graphics g = Graphics.FromImage(b))
                {
                    SizeF s = g.MeasureString(text.Length == 0 ? " " : text, font, PointF.Empty, StringFormat.GenericTypographic);
                    return new SizeF(text.Length == 0 ? 0 : s.Width * 1440f / Dpi, s.Height * 1440f / Dpi);
                }
            }
        }
    }
}
