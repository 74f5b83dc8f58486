/*
 * Picks the input file from the program arguments: the first one ending in ".csv", compared
 * case-sensitively, is stored for InputFile and the rest are ignored. Without such an argument
 * parsing fails and InputFile keeps its previous value, null on first use.
 */
using System;

namespace CCFMaker
{
    static class CommandLineParser
    {
        static string m_InputFile;

        public static string InputFile
        {
            get { return m_InputFile; }
        }

        public static bool ParseCommandLineArguments(string[] a_Arguments)
        {
            if (a_Arguments == null)
            {
                return false;
            }

            foreach (string arg in a_Arguments)
            {
                if (arg != null && arg.EndsWith(".csv"))
                {
                    m_InputFile = arg;
                    return true;
                }
            }
            return false;
        }
    }
}
