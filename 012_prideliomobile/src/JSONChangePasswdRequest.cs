/*
 * Holds newPassword alongside password for a password change request.
 */
namespace pridelio.mobile
{
    public class JSONChangePasswdRequest
    {
        public string newPassword;
        public string password;
    }
}
