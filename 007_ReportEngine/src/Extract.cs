/*
 * Pulls the two score JSON files out of a zip archive into a temporary folder, reads their text
 * into the two public fields, then deletes that folder.
 */
using System;
using System.IO;

namespace ReportEngine
{
    #region Extract Class
    public class Extract
    {
        public string ExerciseScores;
        public string StudentScores;

        public void ExtractContents(string sourceZip, string destinationPath)
        {
            ICSharpCode.SharpZipLib.Zip.FastZip fastZip = new ICSharpCode.SharpZipLib.Zip.FastZip();
            fastZip.ExtractZip(sourceZip, destinationPath, "exercisescores.json");
            fastZip.ExtractZip(sourceZip, destinationPath, "studentscores.json");

            if (!Directory.Exists(destinationPath)) return;

            // Only the immediate subfolders of destinationPath are searched, and file names are
            // matched without regard to case. If several subfolders hold the same file, the last
            // one read wins, and a file that is not found leaves its field unchanged.
            foreach (string s in Directory.GetDirectories(destinationPath))
            {
                foreach (string f in Directory.GetFiles(s))
                {
                    string fileName = Path.GetFileName(f);
                    if (fileName.ToLowerInvariant() == "exercisescores.json")
                    {
                        this.ExerciseScores = File.ReadAllText(f);
                        continue;
                    }
                    if (fileName.ToLowerInvariant() == "studentscores.json")
                    {
                        this.StudentScores = File.ReadAllText(f);
                        continue;
                    }
                }
            }

            //clean temp directory
            try
            {
                // Deletion errors are swallowed so that a failed cleanup does not throw out of
                // ExtractContents after the scores have been read.
                Directory.Delete(destinationPath, true);
            }
            catch (Exception)
            {

            }
        }
    }
    #endregion
}
