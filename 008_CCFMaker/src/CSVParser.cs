/*
 * Turns a semicolon-separated student list into one classroom XML file per school and class.
 * ParseFile skips the header line, splits each later line and, through RowReader, stores its four
 * fields (school code, class name, student name, login name) in m_Items. WriteToCCF runs
 * afterwards and walks those rows in order. A new file starts only when the school/class path
 * differs from the previous row's, so rows of one class must be consecutive. Each file holds a
 * Session 0 with its students placed on a grid, then empty sessions 1 to 5.
 */
using System;
using System.IO;
using System.Xml;
using System.Text;
using System.Collections;

namespace CCFMaker
{
    public enum RowTypes
    {
            Title,
            Data
    }

    class ClassroomCSVParser
    {
        /// <summary>
        /// Types handed to every RowReader, one per column; all four columns are strings.
        /// </summary>
        DataTypes[] COLUMN_DATATYPES = new DataTypes[] { DataTypes.String, DataTypes.String, DataTypes.String, DataTypes.String };
        /// <summary>
        /// Each element is an ArrayList of four strings for one data row, kept in file order.
        /// </summary>
        private ArrayList m_Items = new ArrayList();
        private const char COLUMN_SEPARATOR = ';';
        /// <summary>
        /// Lines that split into any other number of fields are rejected by RowReader.
        /// </summary>
        private const int COLUMN_COUNT = 4;

        /// <summary>
        /// Returns false without reading if the file is missing, otherwise ReadFile's result;
        /// m_Items is never cleared, so a second call appends to the first file's rows.
        /// </summary>
        public bool ParseFile(string a_InputFile)
        {
            if (!System.IO.File.Exists(a_InputFile))
            {
                return false;
            }

            StreamReader reader = new StreamReader(a_InputFile);
            bool retval = this.ReadFile(reader);
            reader.Close();
            return retval;
        }

        private bool ReadFile(StreamReader a_Reader)
        {
            bool retval = true;
            // The title row is discarded unchecked; a file holding only it yields no rows.
            a_Reader.ReadLine(); // We don't want to read the first line
            
            while (a_Reader.EndOfStream == false)
            {
                RowReader rowParser = new RowReader(COLUMN_COUNT, COLUMN_DATATYPES);

                // Read a line
                string row = a_Reader.ReadLine();

                // Parse the line
                string[] columns;
                // A blank line, including one left at the end of the file, fails the whole parse;
                // rows read before it stay in m_Items.
                if (this.ParseRow(row, out columns) == false) 
                {
                    retval = false;
                    break;
                }
                    
                // Generate a new row
                ArrayList items;
                // Fails when the split gives other than four fields, e.g. a student name
                // containing a semicolon gives five.
                if (rowParser.ReadRow(columns, out items) == false)
                {
                    retval = false;
                    break;
                }

                // Add to the list
                m_Items.Add(items);
            }

            return retval;        
        }

        /// <summary>
        /// Returns false if a later class file already exists, otherwise true. With no parsed rows
        /// w stays null when the final footer is written, so that call throws and Main's catch
        /// reports it.
        /// </summary>
        public bool WriteToCCF()
        {
            // Grid position and student ID restart at these values for every class file.
            int x = 20;
            int y = 0;
            int id = 1;
            
            // Setup XML writer
            XmlWriterSettings settings = new XmlWriterSettings();
            // Files are written as big-endian UTF-16.
            settings.Encoding = System.Text.Encoding.BigEndianUnicode;
            settings.ConformanceLevel = ConformanceLevel.Document;

            string prevFilename = "";
            XmlWriter w = null;

            foreach (ArrayList row in this.m_Items)
            {
                string schoolcode = (string)row[0];
                string classname = (string)row[1];
                string studentname = (string)row[2];
                string loginname = (string)row[3];

                // Illegal characters are stripped from both parts, giving a path school/class.ccf
                // relative to the working directory.
                string sc = MakeSafeFilename(schoolcode);
                string cl = MakeSafeFilename(classname);
                string filename = System.IO.Path.Combine(sc, cl + ".ccf");

                // Create the school folder
                if (System.IO.Directory.Exists(sc) == false)
                {
                    System.IO.Directory.CreateDirectory(sc);
                }

                // Create the writer
                if (w == null) 
                {
                    // The first file is created without the File.Exists check used for later ones,
                    // so an existing file of that name is overwritten.
                    w = XmlWriter.Create(filename, settings);
                    WriteClassFileHeader(ref w, classname);
                } 
                else if (filename.Equals(prevFilename) == false) 
                {
                    // Ends the previous class's Session 0 and Classroom and closes its file before
                    // the counters reset.
                    WriteClassFileFooter(ref w);
                    w.Close();

                    x = 20;
                    y = 0;
                    id = 1;

                    // Stops at once, leaving files already written, e.g. when a class reappears
                    // after a different one.
                    if (System.IO.File.Exists(filename))
                    {
                        return false;
                    }

                    w = XmlWriter.Create(filename, settings);
                    WriteClassFileHeader(ref w, classname);
                }


                WriteClassFileStudent(ref w, id, studentname, loginname, x, y);

                // Students are 40 apart: x runs 20, 60, ..., 540, then 580 wraps to 20 with y 60
                // higher, so each grid row holds 14 students.
                x += 40;
                if (x >= 560)
                {
                    y += 60;
                    x = 20;
                }
                id++;

                // Thus the 10000th student of a class gets ID 10001.
                if (id == 10000)
                {
                    id++; // 10000 is taken by the school code
                }

                // Compared with the next row's path to detect a change of class.
                prevFilename = filename;
            }

            // Write final info
            WriteClassFileFooter(ref w);
            w.Close();
            
            return true;
        }

        /// <summary>
        /// Writes one Student element; ID, WSNumber and WSDomain all carry the running id, e.g. the
        /// third student gets 3 in each.
        /// </summary>
        private void WriteClassFileStudent(ref XmlWriter w, int a_Id, string a_StudentName, string a_LoginName, int x, int y)
        {
            w.WriteStartElement("Student");
            w.WriteAttributeString("ID", a_Id.ToString());
            w.WriteAttributeString("PosNo", "");
            w.WriteAttributeString("Name", a_StudentName);
            w.WriteAttributeString("SessionID", "0");
            w.WriteAttributeString("WSNumber", a_Id.ToString());
            w.WriteAttributeString("WSDomain", a_Id.ToString());  // Uses the same id as wsnr, since the login address is a unique address. Hence, this name should also be a unique name.
            w.WriteAttributeString("X", x.ToString());
            w.WriteAttributeString("Y", y.ToString());
            w.WriteAttributeString("MACAddress", "");
            w.WriteAttributeString("ComputerName", "");
            w.WriteAttributeString("LoginName", a_LoginName);
            w.WriteAttributeString("ConnType", "0");

            w.WriteEndElement();
        }

        /// <summary>
        /// Expects the writer inside the Session 0 left open by WriteClassFileHeader: the first
        /// WriteEndElement closes it, five empty sessions 1 to 5 follow, and the last call closes
        /// Classroom.
        /// </summary>
        private void WriteClassFileFooter(ref XmlWriter w)
        {
            w.WriteEndElement();

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "1");
            w.WriteAttributeString("ActivityType", "1");
            w.WriteEndElement();

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "2");
            w.WriteAttributeString("ActivityType", "1");
            w.WriteEndElement();

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "3");
            w.WriteAttributeString("ActivityType", "1");
            w.WriteEndElement();

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "4");
            w.WriteAttributeString("ActivityType", "1");
            w.WriteEndElement();

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "5");
            w.WriteAttributeString("ActivityType", "1");
            w.WriteEndElement();

            w.WriteEndElement();
        }

        /// <summary>
        /// Leaves Classroom and Session 0 open so Student elements land inside Session 0;
        /// WriteClassFileFooter closes both.
        /// </summary>
        private void WriteClassFileHeader(ref XmlWriter w, string className)
        {
            w.WriteStartElement("Classroom");
            w.WriteAttributeString("ClassName", className);
            w.WriteAttributeString("ActiveSessionID", "0");

            w.WriteStartElement("Session");
            w.WriteAttributeString("ID", "0");
            w.WriteAttributeString("ActivityType", "1");
        }
        
        /// <summary>
        /// Removes, rather than replaces, every invalid file name or path character and four quote
        /// marks; a name made only of these becomes empty.
        /// </summary>
        private string MakeSafeFilename(string safe)
        {
            foreach (char c in System.IO.Path.GetInvalidFileNameChars())
            {
                safe = safe.Replace(c.ToString(), "");
            }

            foreach (char c in System.IO.Path.GetInvalidPathChars())
            {
                safe = safe.Replace(c.ToString(), "");
            }

            safe = safe.Replace("´", "");
            safe = safe.Replace("`", "");
            safe = safe.Replace("”", "");
            safe = safe.Replace("“", "");

            return safe;
        }

        /// <summary>
        /// Fails only on null or empty lines; the field count is checked afterwards by RowReader.
        /// </summary>
        private bool ParseRow(string a_Row, out string[] a_Columns)
        {
             a_Columns = null;

            if (a_Row == null || a_Row == "")
            {
                return false;
            }

            string[] row = a_Row.Split(COLUMN_SEPARATOR);

            if (row.Length < 1)
            {
                return false;
            }

            a_Columns = row;

            return true;
        }
    }
}
