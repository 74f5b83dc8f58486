// Stand-in for Pridelio.ExternalApplicationUtil, the connection through which a helper program of the
// classroom, such as the teacher's browser, gets its sessions from the classroom state manager and
// passes data to the students, which does not run here. The classroom is fed instead: Start opens the
// group named on the command line as session 2 of classroom 1, then each line of standard input is
// delivered as one message, "<msgid> <classroom> <session> [text]". The text of message 3 (a session
// opens) is the session's name; any other text is passed on as it stands, its commands split by "_|_".
// What is passed to the students is written to standard output, one line a message, a serialised
// command list as its commands joined by " | ".
using System;
using System.Collections;
using System.IO;
using System.Runtime.Serialization;
using System.Runtime.Serialization.Formatters.Binary;
using System.Text;
using System.Threading;

namespace Pridelio.ExternalApplicationUtil
{
    /// <summary>What the connection hands each message it gets to.</summary>
    public interface IExternalAppUtilMessagingInteface
    {
        void ReceiveMessage(byte[] bData, int length, int msgid, Object classroom, Object destination);
    }

    public class ExternalAppUtilConnection
    {
        public const int SESSION_OPENED = 3;
        public const int COMMAND_LINE_CLASSROOM = 1;
        public const int COMMAND_LINE_SESSION = 2;

        private readonly IExternalAppUtilMessagingInteface m_Receiver;
        private volatile bool m_Stopped;

        public ExternalAppUtilConnection(IExternalAppUtilMessagingInteface aReceiver)
        {
            m_Receiver = aReceiver;
        }

        /// <summary>
        /// Joins the classroom: a group name opens the group's session, whose students are the
        /// clients, and standard input is read for more messages until it ends or the connection stops.
        /// </summary>
        public void Start(string aGroupName, string[] aClients)
        {
            Thread w_reader = null;

            if (!String.IsNullOrEmpty(aGroupName))
            {
                Console.WriteLine("Classroom " + COMMAND_LINE_CLASSROOM + ": session " + COMMAND_LINE_SESSION + " (" + aGroupName + ") opens"
                    + (aClients == null ? "" : " for " + String.Join(", ", aClients)));
                Deliver(SESSION_OPENED, COMMAND_LINE_CLASSROOM, COMMAND_LINE_SESSION, aGroupName);
            }
            w_reader = new Thread(new ThreadStart(ReadInput));
            w_reader.IsBackground = true;
            w_reader.Start();
        }

        /// <summary>Delivers one message written as a line of input; false if the line is no message.</summary>
        public bool Deliver(string aLine)
        {
            string[] w_parts = aLine.Trim().Split(new char[] { ' ' }, 4);
            int w_msgid, w_classroom, w_session;

            if (w_parts.Length < 3 || !Int32.TryParse(w_parts[0], out w_msgid) || !Int32.TryParse(w_parts[1], out w_classroom)
                || !Int32.TryParse(w_parts[2], out w_session))
            {
                return false;
            }
            Deliver(w_msgid, w_classroom, w_session, w_parts.Length > 3 ? w_parts[3] : "");
            return true;
        }

        public void PassData(byte[] aData, int aMsgId, Object aClassroom, Object aUser)
        {
            string w_text = null;

            try
            {
                w_text = String.Join(" | ", (string[])((ArrayList)new BinaryFormatter().Deserialize(new MemoryStream(aData))).ToArray(typeof(string)));
            }
            catch (SerializationException)
            {
                w_text = Encoding.ASCII.GetString(aData);
            }
            Console.WriteLine("Message " + aMsgId + " to classroom " + aClassroom + ", session " + aUser + ": " + w_text);
        }

        /// <summary>Leaves the classroom with the given message; no more messages are delivered.</summary>
        public void Stop(int aMsgId, Object aClassroom, Object aUser)
        {
            m_Stopped = true;
            Console.WriteLine("Message " + aMsgId + ": the browser leaves the classroom");
        }

        private void Deliver(int aMsgId, int aClassroom, int aSession, string aText)
        {
            byte[] w_data = null;
            Hashtable w_properties = null;
            MemoryStream w_stream = null;

            if (aMsgId == SESSION_OPENED)
            {
                w_properties = new Hashtable();
                w_properties[CMCCommon.CMCCommonDefs.CMC_BROWSER_PROP_SESSION_NAME] = aText;
                w_stream = new MemoryStream();
                new BinaryFormatter().Serialize(w_stream, w_properties);
                w_data = w_stream.ToArray();
            }
            else
            {
                w_data = Encoding.UTF8.GetBytes(aText);
            }
            m_Receiver.ReceiveMessage(w_data, w_data.Length, aMsgId, aClassroom, aSession);
        }

        private void ReadInput()
        {
            string w_line = null;

            while (!m_Stopped && (w_line = Console.In.ReadLine()) != null)
            {
                if (!m_Stopped && !Deliver(w_line))
                    Console.WriteLine("Not a message: " + w_line);
            }
        }
    }
}
