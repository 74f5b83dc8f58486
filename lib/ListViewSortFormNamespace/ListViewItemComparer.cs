// The list view sorter (namespace ListViewSortFormNamespace) named by the exam result viewer (010):
// orders a ListView's rows by the text of one column.
using System;
using System.Collections;
using System.Windows.Forms;

namespace ListViewSortFormNamespace
{
    public class ListViewItemComparer : IComparer
    {
        private readonly int col;

        public ListViewItemComparer(int column)
        {
            col = column;
        }

        /// <summary>
        /// Compares the column's texts, ordinal and case-insensitive; a row without that column
        /// counts as empty text.
        /// </summary>
        public int Compare(object x, object y)
        {
            return string.Compare(TextOf(x as ListViewItem), TextOf(y as ListViewItem), StringComparison.OrdinalIgnoreCase);
        }

        private string TextOf(ListViewItem item)
        {
            return item == null || col >= item.SubItems.Count ? "" : item.SubItems[col].Text;
        }
    }
}
