/*
 * One user profile with a type code, school details and a contract flag.
 */
namespace pridelio.mobile
{
    public class JSONProfile
    {
        public int id;
        public int type;
        public string name;
        public int schoolId;
        public string schoolName;
        public string schoolCode;
        public bool hasActiveContract;

        /// <summary>
        /// Yields the name, then " - " and schoolName only when schoolName is not null, then the
        /// text from MobileTool.GetVerbalProfileType inside " ( ... )"; an empty schoolName still
        /// adds the dash.
        /// </summary>
        public override string ToString()
        {
            return name + (schoolName != null ? " - " + schoolName : string.Empty) + " ( " + MobileTool.GetVerbalProfileType(type) + " )";
        }
    }
}
