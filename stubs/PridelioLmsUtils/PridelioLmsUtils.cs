// Stand-in for the LMS client library (namespace PridelioLmsUtils) and the LMS server behind it,
// neither of which is here. Sign-in is not rebuilt: no user is ever signed in and no course comes back,
// so CallaVio's login reports that the LMS refused.
namespace PridelioLmsUtils
{
    public class CourseInfo
    {
        private bool m_HasProperties;

        /// <summary>Signs the user in at the LMS and fetches the user's courses. There is no LMS: refused.</summary>
        public bool syncroinit(string lmsUrl, string address, string username, string password)
        {
            m_HasProperties = false;
            return false;
        }

        /// <summary>Whether the sign-in brought course data.</summary>
        public bool HasProperties()
        {
            return m_HasProperties;
        }
    }

    public class LmsWorker
    {
        private static readonly LmsWorker s_Instance = new LmsWorker();
        private bool m_Keepalive;

        public static LmsWorker Instance
        {
            get { return s_Instance; }
        }

        /// <summary>Whether the LMS session is kept open between calls.</summary>
        public void SetKeepalive(bool keepalive)
        {
            m_Keepalive = keepalive;
        }
    }
}
