// Keeps the calls to the hidden-string table compiling. The texts stay hidden: no decoder, each call
// gives back its number as text.
internal static class MessageTable
{
    public static string dw(int id)
    {
        return id.ToString();
    }
}
