/*
 * Holds the element and attribute names of a classroom XML file, laid out as in the sample below.
 * The root is a Classroom element with a class name and an active session ID. It contains Session
 * elements, and Student entries hold ID, position, name, session, workstation, screen coordinates,
 * network and login fields.
 */
namespace CCFMaker
{
    /*
     <Classroom ClassName="" ActiveSessionID="0">
	    <Session ID="0" ActivityType="1">
		    <Student ID="1" PosNo="" Name="" SessionID="0" WSNumber="1" WSDomain="" X="16" Y="10" MACAddress="" ComputerName="" LoginName="" ConnType="0"  />
	    </Session>
     </Classroom>
     */
    public static class CCFNodeNames
    {
        /// <summary>
        /// Root element name; the ClassName and ActiveSessionID constants below are its attributes.
        /// </summary>
        public const string CLASSROOM = "Classroom";
        public const string CLASSROOM_NAME = "ClassName";
        public const string ACTIVE_SESID = "ActiveSessionID";
        public const string SESSION = "Session";
        public const string ID = "ID";
        public const string ACTIVITY_ID = "ActivityType";
        public const string POSNO = "PosNo";
        public const string NAME = "Name";
        public const string SESID = "SessionID";
        public const string WSNR = "WSNumber";
        public const string WSDOMAIN = "WSDomain";
        public const string LOC_X = "X";
        public const string LOC_Y = "Y";
        public const string STUDENT = "Student";
        public const string MAC_ADDRESS = "MACAddress";
        public const string CONNTYPE = "ConnType";
        public const string COMPUTERNAME = "ComputerName";
        public const string LOGINNAME = "LoginName";
    }
}
