using System;
using System.IO;
using System.Linq;
using System.Xml.Linq;
using Xunit;

namespace CCFMaker.Tests
{
    // CCFMaker writes into the current folder, so these tests must not run beside others that change it.
    public class ProgramTests : IDisposable
    {
        private readonly string m_OldDir = Environment.CurrentDirectory;
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "ccfmaker-" + Guid.NewGuid().ToString("N"));
        private StringWriter m_Out = new StringWriter();

        public ProgramTests()
        {
            Directory.CreateDirectory(m_Dir);
            Environment.CurrentDirectory = m_Dir;
            Console.SetOut(m_Out);
        }

        public void Dispose()
        {
            Console.SetOut(new StreamWriter(Console.OpenStandardOutput()) { AutoFlush = true });
            Environment.CurrentDirectory = m_OldDir;
            Directory.Delete(m_Dir, true);
        }

        private static int RunMain(params string[] args)
        {
            return (int)typeof(CCFNodeNames).Assembly.EntryPoint.Invoke(null, new object[] { args });
        }

        private static XElement[] Students(string file)
        {
            XDocument doc = XDocument.Load(Path.Combine("S01", file).Replace('\\', Path.DirectorySeparatorChar));
            return doc.Root.Elements("Session").First().Elements("Student").ToArray();
        }

        [Fact]
        public void WritesOneClassFilePerClassWithIdsAndSeats()
        {
            var rows = new[] { "School;Class;Student;Login" }
                .Concat(Enumerable.Range(1, 15).Select(i => "S01;3A;Pupil " + i + ";p" + i))
                .Concat(new[] { "S01;3B;Cy Dunn;cdunn", "S02;4C;Di Moss;dmoss" });
            File.WriteAllLines("students.csv", rows);

            Assert.Equal(0, RunMain("students.csv"));
            Assert.Contains("Class file(s) created succesfully.", m_Out.ToString());

            XElement[] a = Students("3A.ccf");
            Assert.Equal(15, a.Length);
            Assert.Equal(new[] { "1", "20", "0", "Pupil 1", "p1" },
                new[] { "ID", "X", "Y", "Name", "LoginName" }.Select(n => (string)a[0].Attribute(n)));
            Assert.Equal(new[] { "14", "540", "0" }, new[] { "ID", "X", "Y" }.Select(n => (string)a[13].Attribute(n)));
            Assert.Equal(new[] { "15", "20", "60" }, new[] { "ID", "X", "Y" }.Select(n => (string)a[14].Attribute(n)));

            XElement[] b = Students("3B.ccf");
            Assert.Equal(new[] { "1", "20", "0", "Cy Dunn" }, new[] { "ID", "X", "Y", "Name" }.Select(n => (string)b[0].Attribute(n)));
            XDocument c = XDocument.Load(Path.Combine("S02", "4C.ccf"));
            Assert.Equal("4C", (string)c.Root.Attribute("ClassName"));
            Assert.Equal(6, c.Root.Elements("Session").Count());
            Assert.Equal("dmoss", (string)c.Root.Element("Session").Element("Student").Attribute("LoginName"));
        }

        [Fact]
        public void MissingArgumentOrInputFileFails()
        {
            Assert.Equal(-1, RunMain());
            Assert.Contains("Usage: CCFMaker <inputfile>", m_Out.ToString());
            Assert.Equal(-1, RunMain("missing.csv"));
            Assert.Contains("Error parsing the CSV file", m_Out.ToString());
        }

        [Fact]
        public void ClassRepeatedAfterAnotherFails()
        {
            File.WriteAllLines("students.csv", new[] { "h", "S01;3A;A;a", "S01;3B;B;b", "S01;3A;C;c" });
            Assert.Equal(-1, RunMain("students.csv"));
            Assert.Contains("Error creating CCF files", m_Out.ToString());
        }
    }
}
