/*
 * Wraps a TV standard value that the enum defines as single-bit flags. Instances compare and hash
 * by that integer, and ToString names the value by the position of its highest set bit in a fixed
 * name table.
 */
namespace AsfStream
{
    using System;

    public class TVFormat
    {
        private TVFormatType m_TVFormat;
        /// <summary>
        /// Entry 0 stands for no bits set, and each later entry is one past a bit position. The
        /// Unknown entries sit at bits that no enum member uses.
        /// </summary>
        private readonly string[] m_formatNames = new string[] { "None", "NTSC M", "NTSC M J", "NTSC 433", "Unknown", "PAL B", "PAL D", "Unknown", "PAL H", "PAL I", "PAL M", "PAL N", "PAL 60", "SECAM B", "SECAM D", "SECAM G", "SECAM H", "SECAM K", "SECAM K1", "SECAM L", "SECAM L1", "PAL N COMBO" };

        public TVFormat()
        {
            this.m_TVFormat = TVFormatType.None;
        }

        public TVFormat(TVFormatType tvformat)
        {
            this.m_TVFormat = tvformat;
        }

        public TVFormat(int tvformat)
        {
            // Enum.ToObject does not check the number against the members, so any integer,
            // including combined bits, is stored as given.
            this.m_TVFormat = (TVFormatType)Enum.ToObject(typeof(TVFormatType), tvformat);
        }

        public override bool Equals(object obj)
        {
            TVFormat format = obj as TVFormat;
            return ((format != null) && (this.Value == format.Value));
        }

        public override int GetHashCode()
        {
            return this.IntValue;
        }

        public override string ToString()
        {
            int index = 0;
            int intValue = this.IntValue;
            // Halving until zero counts the bit length. PAL_B is 16, which halves five times to
            // give index 5, "PAL B". Combined bits take the name of the highest one, and zero or
            // negative values give "None".
            while (intValue > 0)
            {
                intValue /= 2;
                index++;
            }
            return this.m_formatNames[index];
        }

        public int IntValue
        {
            get
            {
                return (int)this.m_TVFormat;
            }
        }

        public TVFormatType Value
        {
            get
            {
                return this.m_TVFormat;
            }
            set
            {
                this.m_TVFormat = value;
            }
        }

        public enum TVFormatType
        {
            None = 0,
            NTSC_M = 1,
            NTSC_M_J = 2,
            NTSC_433 = 4,
            PAL_B = 0x10,
            PAL_D = 0x20,
            PAL_H = 0x80,
            PAL_I = 0x100,
            PAL_M = 0x200,
            PAL_N = 0x400,
            PAL_60 = 0x800,
            SECAM_B = 0x1000,
            SECAM_D = 0x2000,
            SECAM_G = 0x4000,
            SECAM_H = 0x8000,
            SECAM_K = 0x10000,
            SECAM_K1 = 0x20000,
            SECAM_L = 0x40000,
            SECAM_L1 = 0x80000,
            PAL_N_COMBO = 0x100000
        }
    }
}
