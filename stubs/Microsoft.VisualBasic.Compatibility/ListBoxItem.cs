// Stand-in part of Microsoft.VisualBasic.Compatibility: a list box or combo box item with its text and
// the number that VB6 kept as the item's ItemData.
namespace Microsoft.VisualBasic.Compatibility.VB6
{
    public class ListBoxItem
    {
        public string ItemString { get; set; }
        public int ItemData { get; set; }

        public ListBoxItem(string ItemString, int ItemData)
        {
            this.ItemString = ItemString;
            this.ItemData = ItemData;
        }

        public override string ToString() { return ItemString; }
    }
}
