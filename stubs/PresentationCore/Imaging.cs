// Stand-in for WPF's PresentationCore imaging types (System.Windows.Media.ImageSource,
// System.Windows.Media.Imaging.BitmapSource / BitmapSizeOptions, System.Windows.Interop.Imaging),
// only what the ribbon's LoadBitmap calls. A BitmapSource keeps a System.Drawing copy of the picture.
using System;

namespace System.Windows.Media
{
    public abstract class ImageSource
    {
    }
}

namespace System.Windows.Media.Imaging
{
    public class BitmapSource : System.Windows.Media.ImageSource
    {
        public BitmapSource(System.Drawing.Bitmap bitmap) { Bitmap = bitmap; }

        /// <summary>The picture as a System.Drawing bitmap (null when the handle could not be read).</summary>
        public System.Drawing.Bitmap Bitmap { get; }
    }

    public class BitmapSizeOptions
    {
        private BitmapSizeOptions() { }
        public static BitmapSizeOptions FromEmptyOptions() => new BitmapSizeOptions();
    }
}

namespace System.Windows.Interop
{
    public static class Imaging
    {
        public static System.Windows.Media.Imaging.BitmapSource CreateBitmapSourceFromHBitmap(IntPtr bitmap, IntPtr palette,
            System.Windows.Int32Rect sourceRect, System.Windows.Media.Imaging.BitmapSizeOptions sizeOptions)
        {
            System.Drawing.Bitmap copy = null;
            try
            {
                using (var img = System.Drawing.Image.FromHbitmap(bitmap))
                    copy = new System.Drawing.Bitmap(img);
            }
            catch (Exception) { }
            return new System.Windows.Media.Imaging.BitmapSource(copy);
        }
    }
}
