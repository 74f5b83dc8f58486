namespace pridelio.mobile
{
    /// <summary>
    /// source.cs reads its strings (HTTP verbs, status and profile type texts, WMI names, the
    /// e-mail pattern) through k.asd. They stay hidden: each call gives its first number as text.
    /// </summary>
    static class k
    {
        public static string asd(int index, int key)
        {
            return index.ToString();
        }
    }
}
