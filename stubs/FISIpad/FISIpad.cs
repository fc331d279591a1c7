// Stand-in for FISIpad.exe, the Windows viewer that TransCAM starts beside itself on a file (its
// log, the last receipt, an ARL or diagnostic report): a window that shows the file named on its
// command line, an RTF file as rich text, any other as plain text.
using System;
using System.IO;
using System.Text;
using System.Windows.Forms;

static class FISIpad
{
    [STAThread]
    static void Main(string[] args)
    {
        // The program names the file as Windows does (backslashes, quoted or not); MONO_IOMAP finds it.
        var fichier = string.Join(" ", args).Trim().Trim('"');
        var texte = new RichTextBox { Dock = DockStyle.Fill, ReadOnly = true, WordWrap = false };
        if (fichier.EndsWith(".rtf", StringComparison.OrdinalIgnoreCase))
            texte.Rtf = File.ReadAllText(fichier, Encoding.Default);
        else
            texte.Text = File.ReadAllText(fichier, Encoding.Default);
        var fenetre = new Form { Text = "FISIpad - " + fichier, Width = 800, Height = 600 };
        fenetre.Controls.Add(texte);
        Application.Run(fenetre);
    }
}
