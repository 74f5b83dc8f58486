/*
 * Turns one split line into a list of its fields after checking the field count. ReadRow copies
 * each field unchanged as a string, in column order.
 */
using System;
using System.Collections;

namespace CCFMaker
{
    public enum DataTypes
    {
        Int,
        String,
        Boolean,
    }

    public class RowReader
    {
        private int m_ColumnCount;
        private DataTypes[] m_DataTypes;

        public RowReader(int a_ColumnCount, DataTypes[] a_DataTypes)
        {
            this.m_ColumnCount = a_ColumnCount;
            this.m_DataTypes = a_DataTypes;
        }


        /// <summary>
        /// Returns false with a null list for a null array or any length other than the
        /// constructor's column count.
        /// </summary>
        public bool ReadRow(string[] a_Row, out System.Collections.ArrayList a_Items)
        {
            // Check statement
            if (a_Row == null || a_Row.Length != m_ColumnCount)
            {
                a_Items = null;
                return false;
            }

            // Collect the columns
            a_Items = new ArrayList();
            for (int i = 0; i < this.m_ColumnCount; i++)
            {
                a_Items.Add(a_Row[i]);

            }
            return true;
        }

    }
}
