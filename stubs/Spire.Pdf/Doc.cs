// Stand-in for Spire.Doc (a word-processing renderer, outside code): an RTF document's text, its
// paragraphs wrapped on A4 pages, drawn as images.
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Text;

namespace Spire.Doc.Documents
{
    public enum ImageType { Bitmap, Metafile }
}

namespace Spire.Doc
{
    public class Document
    {
        private string texte = "";

        /// <summary>Reads the text of the RTF: its paragraphs, without the tables and control words.</summary>
        public void LoadRtf(Stream stream)
        {
            var rtf = new StreamReader(stream, Encoding.GetEncoding(1252)).ReadToEnd();
            var sb = new StringBuilder();
            var ignorer = new Stack<bool>();
            bool ignore = false;
            for (int i = 0; i < rtf.Length; i++)
            {
                char c = rtf[i];
                if (c == '{') { ignorer.Push(ignore); continue; }
                if (c == '}') { ignore = ignorer.Count > 0 && ignorer.Pop(); continue; }
                if (c == '\\')
                {
                    int j = i + 1;
                    if (j < rtf.Length && (rtf[j] == '\\' || rtf[j] == '{' || rtf[j] == '}')) { if (!ignore) sb.Append(rtf[j]); i = j; continue; }
                    if (j < rtf.Length && rtf[j] == '\'') { if (!ignore) sb.Append(Encoding.GetEncoding(1252).GetString(new[] { System.Convert.ToByte(rtf.Substring(j + 1, 2), 16) })); i = j + 2; continue; }
                    if (j < rtf.Length && rtf[j] == '*') { ignore = true; i = j; continue; }
                    while (j < rtf.Length && char.IsLetter(rtf[j])) j++;
                    string mot = rtf.Substring(i + 1, j - i - 1);
                    while (j < rtf.Length && (char.IsDigit(rtf[j]) || rtf[j] == '-')) j++;
                    if (j < rtf.Length && rtf[j] == ' ') j++;
                    i = j - 1;
                    if (mot == "fonttbl" || mot == "colortbl" || mot == "stylesheet" || mot == "info" || mot == "pict") ignore = true;
                    else if (!ignore && (mot == "par" || mot == "line")) sb.Append('\n');
                    else if (!ignore && mot == "tab") sb.Append('\t');
                    continue;
                }
                if (c == '\r' || c == '\n') continue;
                if (!ignore) sb.Append(c);
            }
            texte = sb.ToString();
        }

        /// <summary>The text on A4 pages (96 dpi, 2 cm margins), one image a page.</summary>
        public Image[] SaveToImages(Documents.ImageType type)
        {
            // The type argument is never read, so every page comes back as a Bitmap, whereas
            // Spire.Doc gives metafile images for ImageType.Metafile.
            var pages = new List<Image>();
            var police = new Font("Arial", 11);
            var zone = new RectangleF(76, 76, 794 - 152, 1123 - 152);
            var reste = texte;
            do
            {
                var page = new Bitmap(794, 1123);
                using (var g = Graphics.FromImage(page))
                {
                    g.Clear(Color.White);
                    int car, lignes;
                    g.MeasureString(reste, police, zone.Size, StringFormat.GenericTypographic, out car, out lignes);
                    g.DrawString(reste.Substring(0, car), police, Brushes.Black, zone, StringFormat.GenericTypographic);
                    reste = reste.Substring(car);
                }
                pages.Add(page);
            } while (reste.Trim().Length > 0);
            return pages.ToArray();
        }
    }
}
