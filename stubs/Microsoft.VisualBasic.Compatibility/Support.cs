// Stand-in for the Support module of Microsoft.VisualBasic.Compatibility.VB6, which Mono does not have:
// the VB6 functions that the parts call (Format with VB6 format strings, twips and pixels, list item data,
// font changes, the default button). Written from the callers; see the README's Stand-ins section.
using System;
using System.Drawing;
using System.Windows.Forms;
using Microsoft.VisualBasic.CompilerServices;

namespace Microsoft.VisualBasic.Compatibility.VB6
{
    [StandardModule]
    public static class Support
    {
        // Forms are laid out at 96 dpi, where a pixel is 1440 / 96 = 15 twips.
        const float TwipsPerPixel = 15f;

        public static string Format(object Expression, string Style = "",
            FirstDayOfWeek DayOfWeek = FirstDayOfWeek.Sunday, FirstWeekOfYear WeekOfYear = FirstWeekOfYear.Jan1)
        {
            return Vb6Format.Format(Expression, Style, DayOfWeek, WeekOfYear);
        }

        public static float TwipsPerPixelX() { return TwipsPerPixel; }
        public static float TwipsPerPixelY() { return TwipsPerPixel; }
        public static double TwipsToPixelsX(double X) { return X / TwipsPerPixel; }
        public static double TwipsToPixelsY(double Y) { return Y / TwipsPerPixel; }
        public static double PixelsToTwipsX(double X) { return X * TwipsPerPixel; }
        public static double PixelsToTwipsY(double Y) { return Y * TwipsPerPixel; }

        static System.Collections.IList Items(Control ListControl)
        {
            if (ListControl is ListBox lb) return lb.Items;
            if (ListControl is ComboBox cb) return cb.Items;
            throw new ArgumentException("Not a list box or combo box.", nameof(ListControl));
        }

        // The data of an item is held by its ListBoxItem; an item added as plain text becomes one when its data is set.
        public static int GetItemData(Control ListControl, int ListIndex)
        {
            return Items(ListControl)[ListIndex] is ListBoxItem item ? item.ItemData : 0;
        }

        public static void SetItemData(Control ListControl, int ListIndex, int ItemData)
        {
            var items = Items(ListControl);
            if (items[ListIndex] is ListBoxItem item)
                item.ItemData = ItemData;
            else
                items[ListIndex] = new ListBoxItem(GetItemString(ListControl, ListIndex), ItemData);
        }

        public static string GetItemString(Control ListControl, int ListIndex)
        {
            object item = Items(ListControl)[ListIndex];
            if (item is ListBoxItem lbi) return lbi.ItemString;
            return ((ListControl)ListControl).GetItemText(item);
        }

        public static Font FontChangeName(Font CurrentFont, string Name)
        {
            return new Font(Name, CurrentFont.Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont);
        }

        public static Font FontChangeSize(Font CurrentFont, float Size)
        {
            return new Font(CurrentFont.FontFamily, Size, CurrentFont.Style, CurrentFont.Unit, CurrentFont.GdiCharSet, CurrentFont.GdiVerticalFont);
        }

        public static Font FontChangeBold(Font CurrentFont, bool Bold)
        {
            return new Font(CurrentFont, Bold ? CurrentFont.Style | FontStyle.Bold : CurrentFont.Style & ~FontStyle.Bold);
        }

        // VB6's Default property: the button that Enter presses on its form.
        public static void SetDefault(Button btn, bool Value)
        {
            Form form = btn.FindForm();
            if (form == null) return;
            if (Value)
                form.AcceptButton = btn;
            else if (form.AcceptButton == btn)
                form.AcceptButton = null;
        }
    }
}
