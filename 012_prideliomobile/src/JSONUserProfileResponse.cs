/*
 * Error code and message plus the user's account details.
 */
namespace pridelio.mobile
{
    public class JSONUserProfileResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONUserProfile data;
    }
}
