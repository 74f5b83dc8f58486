// A video stream server as the classroom programs see it: its own properties (Server), the streams
// it serves, the files it can stream and the video sources it has. Keys are the streamer client's
// property names.
using System.Collections;

namespace CMCCommon
{
    public class StreamerServer
    {
        public Hashtable Server = new Hashtable();
        public Hashtable[] Streams = new Hashtable[0];
        public Hashtable[] Files = new Hashtable[0];
        public string[] Sources = new string[0];

        /// <summary>The first stream whose property a_Key equals a_Value, or null.</summary>
        public Hashtable GetStreamByProperty(object a_Key, object a_Value)
        {
            foreach (Hashtable stream in Streams)
            {
                if (stream != null && Equals(stream[a_Key], a_Value))
                {
                    return stream;
                }
            }
            return null;
        }
    }

    /// <summary>The applications open on a workstation: program file name to window caption.</summary>
    public class CMCApplicationList : SortedList
    {
    }
}
