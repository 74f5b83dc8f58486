/*
 * One file entry with name, URI and integer size, listed by JSONFilesData.
 */
namespace pridelio.mobile
{
    public class JSONFile
    {
        public string name;
        public string uri;
        public int size;
    }
}
