/*
 * Makes one colour transparent in one image-list entry by editing the fetched image and storing it
 * back at the same index.
 */
using System.Windows.Forms;
using System.Drawing;

namespace CallaVio
{
    public class ImageUtills
    {
        public ImageUtills()
        {
        }

        public static void MakeImageListImgTranparent(ImageList imgList, Color transp, int index)
        {
            // The entry must be a Bitmap, or the cast throws.
            Image img = imgList.Images[index];
            ((Bitmap)img).MakeTransparent(transp);
            imgList.Images[index] = img;
        }
    }
}
