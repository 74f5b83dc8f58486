// Keeps the calls to the hidden-string table compiling. The texts stay hidden: no decoder, each call
// gives back its number as text.
static class j
{
 public static string et( int id )
 {
  return id.ToString();
 }
}
