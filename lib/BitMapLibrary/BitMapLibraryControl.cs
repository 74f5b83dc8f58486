// The media launcher's picture library (namespace BitMapLibrary), named by NMediaLauncher. Its art is
// missing: each picture is a blank grey placeholder of the size its place in the launcher has, the
// buttons darker than the header and footer behind them.
using System.Drawing;

namespace BitMapLibrary
{
    public enum Bitmaplibrary
    {
        bitmaplibrary_footer,
        bitmaplibrary_header,
        bitmaplibrary_exit,
        bitmaplibrary_back,
        bitmaplibrary_confirm,
        bitmaplibrary_preview
    }

    public class BitMapLibraryControl
    {
        public Image get_Image(Bitmaplibrary image)
        {
            Bitmap bitmap;
            switch (image)
            {
                case Bitmaplibrary.bitmaplibrary_footer: bitmap = new Bitmap(587, 65); break;
                case Bitmaplibrary.bitmaplibrary_header: bitmap = new Bitmap(587, 85); break;
                case Bitmaplibrary.bitmaplibrary_confirm:
                case Bitmaplibrary.bitmaplibrary_preview: bitmap = new Bitmap(84, 39); break;
                default: bitmap = new Bitmap(40, 40); break;
            }
            using (Graphics g = Graphics.FromImage(bitmap))
            {
                g.Clear(bitmap.Width < 100 ? Color.Gray : Color.LightGray);
            }
            return bitmap;
        }
    }
}
