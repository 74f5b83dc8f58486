/*
 * Sign-up data: login, password, name and device id.
 */
namespace pridelio.mobile
{
    public class JSONSignUpRequest
    {
        public string login;
        public string password;
        public string name;
        public string deviceId;
    }
}
