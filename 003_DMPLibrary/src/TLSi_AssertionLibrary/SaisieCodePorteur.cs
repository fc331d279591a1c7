/*
 * A modal WinForms dialog that asks for the CPS card's PIN in a masked text box, with OK and
 * Annuler buttons. The dialog is shown at most once per instance: CodePin opens it on its first
 * read and keeps the answer for every later read.
 */
using System.Drawing;
using System.Windows.Forms;

namespace TLSi_AssertionLibrary
{
    /// <summary>
    /// Asks the user for the PIN of the CPS card. CodePin shows the dialog on first read and gives
    /// the typed code, or "" when the user cancels.
    /// </summary>
    public class SaisieCodePorteur : Form
    {
        private readonly TextBox saisie = new TextBox();
        private string codePin;

        public SaisieCodePorteur()
        {
            Text = "Code porteur de la carte CPS";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            StartPosition = FormStartPosition.CenterScreen;
            MinimizeBox = false;
            MaximizeBox = false;
            ClientSize = new Size(260, 90);
            Label libelle = new Label { Text = "Code porteur :", Location = new Point(12, 15), AutoSize = true };
            saisie.Location = new Point(110, 12);
            saisie.Width = 130;
            saisie.PasswordChar = '*';
            // At most 8 characters can be typed, and each one shows as an asterisk.
            saisie.MaxLength = 8;
            Button ok = new Button { Text = "OK", DialogResult = DialogResult.OK, Location = new Point(84, 52) };
            Button annuler = new Button { Text = "Annuler", DialogResult = DialogResult.Cancel, Location = new Point(165, 52) };
            Controls.AddRange(new Control[] { libelle, saisie, ok, annuler });
            AcceptButton = ok;
            CancelButton = annuler;
        }

        public string CodePin
        {
            get
            {
                // codePin stays null only until the first read, so later reads return the kept
                // answer without showing the dialog again, even after a cancel, which is kept as
                // an empty string.
                if (codePin == null)
                    codePin = ShowDialog() == DialogResult.OK ? saisie.Text : "";
                return codePin;
            }
        }
    }
}
