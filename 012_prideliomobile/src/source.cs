/*
 * Derives a machine identifier by querying two WMI properties and hashing their concatenation with
 * ComputeMD5String. It also converts between Unix-epoch milliseconds and DateTime, maps small
 * integer codes to display text, checks email format and reverses a per-character substitution
 * encoding. These helpers are independent of each other, and none keeps state between calls.
 */
using System;
using System.Text;
using System.Management;

namespace pridelio.mobile
{
    public static class MobileTool
    {
        // let's use WMI Information to calculate a valid and good LearnerPad device id
        public static String GetMyDeviceId()
        {
            // Each lookup returns an empty string when its WMI query fails, so an id is still
            // produced from a partial or empty concatenation rather than an exception being
            // thrown.
            String motherBoardInfo = MyWMIInfo.getWmiObjectValue(k.asd(28, 0x1E), k.asd(21, 0x78));
            String processorInfo = MyWMIInfo.getWmiObjectValue(k.asd(28, 0xE), k.asd(21, 0x78));

            // The board value comes before the processor value, and the same inputs on the same
            // machine always give the same hash.
            return MobileTool.ComputeMD5String(motherBoardInfo + processorInfo);
        }

        public static class MyWMIInfo
        {
            // WMI Hack Stuff
            public static String getWmiObjectValue(String valueName, String wmiQueryTable)
            {
                return getWmiObjectValue(valueName, wmiQueryTable, null);
            }

            /// <summary>
            /// Runs the query in the scope given by k.asd and appends the named property of every
            /// returned object, with no separator. Any exception, such as a missing property or a
            /// null value reaching ToString, discards partial results and returns empty.
            /// </summary>
            public static String getWmiObjectValue(String valueName, String wmiQueryTable, String wherePart)
            {
                String query;
                // A null or empty where clause selects the two-placeholder format; any other value
                // uses the three-placeholder one.
                if ((wherePart == null) || (wherePart == String.Empty))
                {
                    query = String.Format(k.asd(53, 0x16), valueName, wmiQueryTable);
                }
                else
                {
                    query = String.Format(k.asd(84, 0x65), valueName, wmiQueryTable, wherePart);
                }
                String returnValue = String.Empty;
                try
                {
                    ManagementObjectSearcher wmiQuery = new ManagementObjectSearcher(k.asd(25, 0x1A), query);
                    foreach (ManagementObject found in wmiQuery.Get())
                    {
                        returnValue += found[valueName].ToString();
                    }
                }
                catch
                {
                    returnValue = String.Empty;
                }
                return returnValue;
            }

        }

        // Java Data Convert Function for Date of TimeUser
        public static DateTime ConvertJavaDate(long javaticks)
        {
            // The epoch has Unspecified kind, which ToLocalTime treats as UTC, so 86400000 becomes
            // 1970-01-02 00:00 UTC expressed in local time.
            DateTime posixTime = new DateTime(1970, 1, 1, 0, 0, 0);

            posixTime = posixTime.AddMilliseconds(javaticks);

            return posixTime.ToLocalTime();
        }

        // Java Date Convert Function
        public static long ConvertNetDate(DateTime datetoconvert)
        {
            // Local and Unspecified inputs are shifted to UTC first, while UTC inputs stay as they
            // are. The cast truncates, so 1970-01-01 00:00:01.5009 UTC gives 1500.
            TimeSpan posixTime = datetoconvert.ToUniversalTime() - new DateTime(1970, 1, 1, 0, 0, 0);
            return (long) posixTime.TotalMilliseconds;
        }

        public static String GetVerbalStatus(int status)
        {
            string[] statusValues = {k.asd(34, 0x1E), k.asd(39, 0x8A), 
                                    k.asd(119, 0x70), k.asd(167, 0x3B), 
                                    k.asd(206, 0x8)};
            // Valid codes are 0 through 4, one per entry; any other value, such as -1 or 5,
            // returns the fallback text.
            if ((status < 0) || (status >= statusValues.Length))
            {
                return k.asd(214, 0x2B);
            } else
            {
                return statusValues[status];
            }
        }

        public static String GetVerbalProfileType(int typenumber)
        {
            string[] typeValues ={k.asd(0x128, 0xE), k.asd(330, 0x6), k.asd(372, 0xD9), 
                                        k.asd(369, 0x10F)};
            // Valid codes are 0 through 3; anything outside that range returns the fallback text.
            if ((typenumber < 0) || (typenumber >= typeValues.Length))
            {
                return k.asd(481, 0x2B);
            }
            else
            {
                return typeValues[typenumber];
            }
        }

        public static String ComputeMD5String(String textToHash)
        {
            using (System.Security.Cryptography.MD5 md5 = System.Security.Cryptography.MD5.Create())
            {
                // BitConverter.ToString renders each byte as two uppercase hex digits joined by
                // dashes. Replace then removes every occurrence of the k.asd result, and ToLower
                // lowercases what remains. ASCII encoding turns non-ASCII characters into '?', so
                // texts that differ only in those characters hash alike.
                return BitConverter.ToString
                    (md5.ComputeHash(Encoding.ASCII.GetBytes(textToHash)))
                   .Replace(k.asd(393, 0x0), string.Empty).ToLower();
           }
        }

        public static bool IsValidEmailAddressFormat(String emailAddress)
        {
            // Matching ignores case; a null address makes Regex.IsMatch throw
            // ArgumentNullException.
            return System.Text.RegularExpressions.Regex.IsMatch(emailAddress, k.asd(281, 0x1B),
                 System.Text.RegularExpressions.RegexOptions.IgnoreCase);
        }
        /// <summary>
        /// Each character is mapped on its own through decodeChar, so the output has the same
        /// length as the input; for example ")!X" decodes to "A10".
        /// </summary>
        public static String DecodePassword(String encodedString)
        {
            char[] chararray = encodedString.ToCharArray();
            for( int index = 0; index < chararray.Length; index++ )
            {
                chararray[index] = decodeChar(chararray[index]);
            }
            return new String(chararray);
        }

        /// <summary>
        /// The table is a fixed substitution rather than a shift: 'X' gives '0' while 'D' gives
        /// 'X'. Any unlisted character, including lowercase letters and plain digits, becomes a
        /// space.
        /// </summary>
        private static char decodeChar(char c)
        {
            switch(c) 
            { 
                case 'X' : return '0';
                case 'S' : return 'Y';
                case 'A' : return 'Z';
                case '!' : return '1';
                case '@' : return '2';
                case '#' : return '3';
                case '$' : return '4';
                case '%' : return '5';
                case ':' : return '6';
                case '?' : return '7';
                case '*' : return '8';
                case '(' : return '9';
                case ')' : return 'A';
                case '_' : return 'B';
                case '+' : return 'C';
                case 'Z' : return 'D';
                case 'Q' : return 'E';
                case 'W' : return 'F';
                case 'E' : return 'G';
                case 'R' : return 'H';
                case 'T' : return 'I';
                case 'Y' : return 'J';
                case 'U' : return 'K';
                case 'I' : return 'L';
                case 'O' : return 'M';
                case 'P' : return 'N';
                case '[' : return 'O';
                case ']' : return 'P';
                case ';' : return 'Q';
                case 'L' : return 'R';
                case 'K' : return 'S';
                case 'J' : return 'T';
                case 'H' : return 'U';
                case 'G' : return 'V';
                case 'F' : return 'W';
                case 'D' : return 'X';
                default : return ' ';
            }
        }
    }

    public static class MyHttpMethod
    {
        /// <summary>
        /// Each field is assigned once, when the class is first initialized.
        /// </summary>
        public static String Get = k.asd(506, 0x0);
        public static String Put = k.asd(512, 0xA);
        public static String Delete = k.asd(502, 0x4);
        public static String Post = k.asd(489, 0x4);
    }

}
