using System;
using System.IO;
using System.IO.Compression;
using System.Windows.Forms;
using Xunit;

namespace ReportEngine.Tests
{
    public class ExtractTests : IDisposable
    {
        private readonly string m_Dir = Path.Combine(Path.GetTempPath(), "reportengine-" + Guid.NewGuid().ToString("N"));

        public ExtractTests()
        {
            Directory.CreateDirectory(m_Dir);
        }

        public void Dispose()
        {
            Directory.Delete(m_Dir, true);
        }

        private string Zip(params string[] namesAndTexts)
        {
            string zip = Path.Combine(m_Dir, "scores.zip");
            using (ZipArchive archive = ZipFile.Open(zip, ZipArchiveMode.Create))
            {
                for (int i = 0; i < namesAndTexts.Length; i += 2)
                {
                    using (StreamWriter w = new StreamWriter(archive.CreateEntry(namesAndTexts[i]).Open()))
                    {
                        w.Write(namesAndTexts[i + 1]);
                    }
                }
            }
            return zip;
        }

        [Fact]
        public void ReadsBothScoreFilesOneFolderDownAndDeletesTheTempFolder()
        {
            string zip = Zip("Class/exercisescores.json", "{\"name\":\"Ex 1\"}",
                             "Class/studentscores.json", "[{\"student\":\"Ann\"}]",
                             "Class/other.json", "x");
            string temp = Path.Combine(m_Dir, "temp");
            Extract extract = new Extract();

            extract.ExtractContents(zip, temp);

            Assert.Equal("{\"name\":\"Ex 1\"}", extract.ExerciseScores);
            Assert.Equal("[{\"student\":\"Ann\"}]", extract.StudentScores);
            Assert.False(Directory.Exists(temp));
        }

        [Fact]
        public void LeavesAFieldNullWhenItsFileIsMissingOrNotOneFolderDown()
        {
            string zip = Zip("exercisescores.json", "{}", "Class/studentscores.json", "[]");
            Extract extract = new Extract();

            extract.ExtractContents(zip, Path.Combine(m_Dir, "temp"));

            Assert.Null(extract.ExerciseScores);
            Assert.Equal("[]", extract.StudentScores);
        }
    }

    // The forms and the save dialogs run on the test thread, one at a time.
    [Collection("Forms")]
    public class ReportFormTests
    {
        [Fact]
        public void RefusesScoresAndReportsUntilThePageSaysItIsReady()
        {
            using (ReportForm form = new ReportForm("Tutor", "4.0"))
            {
                WebBrowser browser = (WebBrowser)form.Controls[0];
                Assert.False(form.IsEngineReady);
                Assert.Equal("Report Engine is not ready!", Assert.Throws<Exception>(() => form.LoadScores("{}", "[]")).Message);
                Assert.Throws<Exception>(() => form.LoadReport("{}"));

                // The page's window.external is the form's script object.
                ((JavaScriptObject)browser.ObjectForScripting).JSEngineReady();

                Assert.True(form.IsEngineReady);
            }
        }

        [Fact]
        public void ThePageShipsNextToTheLibraryWithTheFunctionsTheFormCalls()
        {
            string page = File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "ReportEngine", "index.html"));

            Assert.Contains("function convertData(exercise, students)", page);
            Assert.Contains("function startApp(report)", page);
            Assert.Contains("window.external.JSEngineReady()", page);
        }

        [Theory]
        [InlineData(false, "ExerciseReport*.json")]
        [InlineData(true, "ExerciseReport*.CSV")]
        public void SavesTheReportThroughTheSaveDialogInTheDefaultFolder(bool csv, string pattern)
        {
            string dir = Path.Combine(Path.GetTempPath(), "reportsave-" + Guid.NewGuid().ToString("N"));
            Directory.CreateDirectory(dir);
            try
            {
                JavaScriptObject script = new JavaScriptObject("Tutor", "4.0") { DefaultSaveDirectory = dir };
                Timer timer = new Timer { Interval = 200 };
                timer.Tick += delegate
                {
                    foreach (Form dialog in Application.OpenForms)
                    {
                        timer.Stop();
                        dialog.AcceptButton.PerformClick();
                        return;
                    }
                };
                timer.Start();

                if (csv) script.SaveAsCSVExerciseReport("a,b");
                else script.SaveAsExerciseReport("{\"a\":1}");
                timer.Dispose();

                string[] saved = Directory.GetFiles(dir, pattern);
                Assert.Single(saved);
                Assert.Equal(csv ? "a,b" : "{\"a\":1}", File.ReadAllText(saved[0]));
            }
            finally
            {
                Directory.Delete(dir, true);
            }
        }
    }
}
