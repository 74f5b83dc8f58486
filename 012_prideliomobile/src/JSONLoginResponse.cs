/*
 * Login reply: an error code and message, plus data holding a token, the user's name and the list
 * of profiles available to choose from.
 */
using System.Collections.Generic;

namespace pridelio.mobile
{
    public class JSONLoginData
    {
        public string token;
        public string name;
        public List<JSONProfile> profiles;
    }

    public class JSONLoginResponse
    {
		public int errorCode;
		public string errorMessage;
        public JSONLoginData data;
    }
}
