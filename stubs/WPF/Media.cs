// Stand-in for the WPF imaging and message-box pieces of PresentationCore/PresentationFramework that
// 028_RevitTCPServerPlugin calls (its ribbon icon and two message boxes): WPF does not run here. An
// image source keeps only its pixel size; a message box writes its text to the trace and answers OK.
using System.Drawing;

namespace System.Windows.Media
{
    public abstract class ImageSource
    {
        public abstract double Width { get; }
        public abstract double Height { get; }
    }
    public class Visual { }
    public class DrawingVisual : Visual
    {
        internal Rect bounds = Rect.Empty;
        public DrawingContext RenderOpen() { return new DrawingContext(this); }
    }
    public class DrawingContext : IDisposable
    {
        readonly DrawingVisual visual;
        internal DrawingContext(DrawingVisual visual) { this.visual = visual; }
        /// <summary>
        /// DrawImage here only widens the visual's bounds to take in the rectangle. WPF records the
        /// image so that it is drawn.
        /// </summary>
        public void DrawImage(ImageSource imageSource, Rect rectangle) { visual.bounds = Rect.Union(visual.bounds, rectangle); }
        public void Close() { }
        public void Dispose() { }
    }
    public struct PixelFormat { }
    public static class PixelFormats
    {
        public static PixelFormat Default { get { return new PixelFormat(); } }
    }
}

namespace System.Windows.Media.Imaging
{
    public class BitmapSource : ImageSource
    {
        public BitmapSource(int pixelWidth, int pixelHeight) { PixelWidth = pixelWidth; PixelHeight = pixelHeight; }
        public int PixelWidth { get; }
        public int PixelHeight { get; }
        public override double Width { get { return PixelWidth; } }
        public override double Height { get { return PixelHeight; } }
    }
    public class BitmapSizeOptions
    {
        public static BitmapSizeOptions FromEmptyOptions() { return new BitmapSizeOptions(); }
    }
    public class RenderTargetBitmap : BitmapSource
    {
        public RenderTargetBitmap(int pixelWidth, int pixelHeight, double dpiX, double dpiY, PixelFormat pixelFormat) : base(pixelWidth, pixelHeight) { }
        /// <summary>
        /// Render draws nothing into the bitmap here, unlike WPF, which renders the visual's
        /// content into the bitmap's pixels.
        /// </summary>
        public void Render(Visual visual) { }
    }
}

namespace System.Windows.Interop
{
    public static class Imaging
    {
        public static Media.Imaging.BitmapSource CreateBitmapSourceFromHBitmap(IntPtr bitmap, IntPtr palette, Int32Rect sourceRect, Media.Imaging.BitmapSizeOptions sizeOptions)
        {
            using (Bitmap b = Image.FromHbitmap(bitmap))
                return new Media.Imaging.BitmapSource(b.Width, b.Height);
        }
    }
}

namespace System.Windows
{
    public enum MessageBoxResult { None = 0, OK = 1, Cancel = 2, Yes = 6, No = 7 }
    public static class MessageBox
    {
        public static MessageBoxResult Show(string messageBoxText)
        {
            Diagnostics.Trace.WriteLine(messageBoxText, "MessageBox");
            return MessageBoxResult.OK;
        }
    }
}
