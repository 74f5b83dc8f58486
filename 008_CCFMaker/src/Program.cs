/*
 * Console entry point running three steps in order: find the .csv argument, parse it, then write
 * the class files. Each failed step prints its own message and returns -1, as does any exception,
 * which is printed in full; success prints a confirmation and returns 0.
 */
using System;
using System.Reflection;

namespace CCFMaker
{
    class Program
    {
        static int Main(string[] args)
        {
            // The version shown is read from the running assembly's metadata.
            Console.WriteLine("PRIDELIO Class Maker Utility.  Version " + Assembly.GetExecutingAssembly().GetName().Version);
            Console.WriteLine("Copyright (c) PRIDELIO Corporation.  All rights reserved.");
            Console.WriteLine();
            try
            {
                if (CommandLineParser.ParseCommandLineArguments(args) == false)
                {
                    Console.WriteLine("Usage: CCFMaker <inputfile>");
                    return -1;
                }

                ClassroomCSVParser parser = new ClassroomCSVParser();
                if (parser.ParseFile(CommandLineParser.InputFile) == false)
                {
                    Console.WriteLine("Error parsing the CSV file");
                    return -1;
                }

                if (parser.WriteToCCF() == false)
                {
                    Console.WriteLine("Error creating CCF files");
                    return -1;
                }

            }
            catch (Exception e)
            {
                Console.WriteLine("Application error occured, please verify your input file structure.");
                Console.WriteLine();
                Console.WriteLine(e.ToString());
                return -1;
            }

            Console.WriteLine("Class file(s) created succesfully.");

            return 0;
        }

    }
}
