/*
 * Turns a details-view list into an in-place cell editor. A click on a cell lays a TextBox over
 * that cell; Return or loss of focus writes the text back, and Escape discards it. Every method
 * shares the editing state held in three fields: the live TextBox, the row being edited and the
 * column index. Committing an edit on the last row appends a blank row and opens its first cell,
 * so entry can continue row after row. The Delete key removes the selected rows after a Yes/No
 * confirmation.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Windows.Forms;
using System.Drawing;

namespace LordeRia.Composants
{
    public class EditableListView : ListView
    {
        TextBox editBox;
        ListViewItem currentItem;
        int currentSubItemIndex;
        /// <summary>
        /// Details view is set because cell positions are computed from column widths, which lay
        /// out cells side by side only in that view.
        /// </summary>
        public EditableListView()
        {

            View = View.Details;
            FullRowSelect = true;

            MouseClick += EditableListView_MouseClick;
            KeyDown += ListView1_KeyDown;
        }

       

        /// <summary>
        /// The target row and column are stored before the box is created so CommitEdit knows where
        /// to write. The box starts with the cell's current text and takes focus so typing goes
        /// straight into it.
        /// </summary>
        void BeginEditSubItem(ListViewItem item, int subItemIndex)
        {
            Rectangle subItemBounds = GetSubItemBounds(item, subItemIndex);
            if (subItemBounds == Rectangle.Empty) return;

            currentItem = item;
            currentSubItemIndex = subItemIndex;

            editBox = new TextBox()
            {
                Bounds = subItemBounds,
                Text = item.SubItems[subItemIndex].Text,
                Parent = this
            };

            editBox.LostFocus += (s, ev) => CommitEdit();
            editBox.KeyDown += (s, ev) =>
            {
                if (ev.KeyCode == Keys.Return) CommitEdit();
                if (ev.KeyCode == Keys.Escape) CancelEdit();
            };

            editBox.Focus();
        }

        /// <summary>
        /// A click outside any row, or past the last column, leaves the list unchanged.
        /// </summary>
        void EditableListView_MouseClick(object sender, MouseEventArgs e)
        {

            var hit = HitTest(e.Location);
            var item = hit.Item;
            int subItemIndex = GetSubItemIndexAt(hit.Item, e.Location);
            if (item == null || subItemIndex < 0) return;
            BeginEditSubItem(item, subItemIndex);
        }

        /// <summary>
        /// Walks the columns left to right, summing widths from the row's left edge. With widths
        /// 100 and 80 and a click 130 pixels right of that edge, column 0 spans 0–99 and column 1
        /// spans 100–179, so 1 is returned. Returns -1 past every column.
        /// </summary>
        int GetSubItemIndexAt(ListViewItem item, Point point)
        {
            int left = item.Bounds.Left;
            for (int i = 0; i < Columns.Count; i++)
            {
                Rectangle bounds = new Rectangle(left, item.Bounds.Top, Columns[i].Width, item.Bounds.Height);
                if (bounds.Contains(point))
                    return i;
                left += Columns[i].Width;
            }
            return -1;
        }
        /// <summary>
        /// Uses the same width summation to give a rectangle one column wide and one row high at
        /// the cell's position.
        /// </summary>
        Rectangle GetSubItemBounds(ListViewItem item, int subItemIndex)
        {
            Rectangle bounds = item.GetBounds(ItemBoundsPortion.Entire);
            int left = bounds.Left;

            for (int i = 0; i < subItemIndex; i++)
                left += Columns[i].Width;

            return new Rectangle(left, bounds.Top, Columns[subItemIndex].Width, bounds.Height);

        }
        private void EditBox_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Return)
                CommitEdit();
            else if (e.KeyCode == Keys.Escape)
                CancelEdit();
        }
        private void EndEdit(object sender, EventArgs e)
        {
            CommitEdit();
        }
        /// <summary>
        /// The row position is checked before currentItem is cleared. If the edited row was the
        /// last one, for example index 2 in a three-row list, a new row is added at index 3 with an
        /// empty subitem for each extra column, and editing restarts on its first cell.
        /// </summary>
        private void CommitEdit()
        {

            if (editBox != null && currentItem != null)
            {
                currentItem.SubItems[currentSubItemIndex].Text = editBox.Text;
                int index = -1;
                bool endOfList = currentItem.Index == Items.Count - 1;
                currentItem = null;
                editBox.Dispose();
                if (endOfList)
                {
                    ListViewItem item = new ListViewItem("");
                    for (int j = 1; j < this.Columns.Count; j++)
                        item.SubItems.Add("");
                    Items.Add(item);
                    index = Items.Count - 1;
                }
                currentSubItemIndex = -1;

                if (index >= 0)
                    BeginEditSubItem(Items[index], 0);
            }
        }

        private void CancelEdit()
        {
            Cleanup();
        }
        private void Cleanup()
        {
            if (editBox != null)
            {
                currentItem = null;
                editBox.Dispose();
                editBox = null;
                currentSubItemIndex = -1;
            }
        }

        /// <summary>
        /// Appends a blank row with one empty subitem per column after the first, then opens its
        /// first cell for editing.
        /// </summary>
        private void addButton_Click(object sender, EventArgs e)
        {
            ListViewItem item = new ListViewItem("");
            for (int i = 1; i < this.Columns.Count; i++)
                item.SubItems.Add("");
            Items.Add(item);
            BeginEditSubItem(item, 0);
        }

        /// <summary>
        /// Shows the number of selected rows in the confirmation and removes them only on Yes.
        /// </summary>
        private void ListView1_KeyDown(object sender, KeyEventArgs e)
        {
            if (e.KeyCode == Keys.Delete && SelectedItems.Count > 0)
            {
                if (MessageBox.Show(
                    string.Format("Delete {0} selected row(s)?", SelectedItems.Count),
                    "Confirm Delete", MessageBoxButtons.YesNo, MessageBoxIcon.Warning)
                    == DialogResult.Yes)
                {
                    foreach (ListViewItem eachItem in SelectedItems)
                    {
                        Items.Remove(eachItem);
                    }
                }
            }
        }
    }
}
