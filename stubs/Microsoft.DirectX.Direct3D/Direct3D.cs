// Stand-in for Managed DirectX (Microsoft.DirectX.Direct3D), a Windows renderer no registry serves
// for Mono. It holds only the members ScreenTransfer.ScreenView calls. There is no Direct3D device
// here: creating a Device always fails, so ScreenView takes its own PictureBox fallback, and no
// other member can be reached.
using System;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;

namespace Microsoft.DirectX.Direct3D
{
    public enum Format { X8R8G8B8 }

    public enum SwapEffect { Flip }

    public enum PresentInterval { One }

    public enum PresentFlag { Video }

    [Flags]
    public enum CreateFlags
    {
        PureDevice = 1,
        HardwareVertexProcessing = 2,
        SoftwareVertexProcessing = 4,
        MultiThreaded = 8,
        DisableDriverManagement = 16
    }

    public enum DeviceType { Hardware, Software, Reference }

    public enum Pool { Default }

    public enum ClearFlags { Target }

    public enum TextureFilter { Linear }

    public enum LockFlags { Discard }

    public enum BackBufferType { Mono }

    public class PresentParameters
    {
        public Format BackBufferFormat;
        public bool Windowed;
        public Control DeviceWindow;
        public SwapEffect SwapEffect;
        public int BackBufferWidth;
        public int BackBufferHeight;
        public PresentInterval PresentationInterval;
        public PresentFlag PresentFlag;
    }

    public class DeviceLostException : Exception
    {
    }

    public class DeviceNotResetException : Exception
    {
    }

    public struct SurfaceDescription
    {
        public int Width;
        public int Height;
    }

    public class GraphicsStream
    {
        public IntPtr InternalData;
    }

    public class Surface : IDisposable
    {
        private Surface()
        {
        }

        public SurfaceDescription Description
        {
            get { throw Device.NoDevice(); }
        }

        public GraphicsStream LockRectangle(LockFlags flags, out int pitch)
        {
            throw Device.NoDevice();
        }

        public void UnlockRectangle()
        {
            throw Device.NoDevice();
        }

        public void Dispose()
        {
        }
    }

    public class Device : IDisposable
    {
        public event EventHandler DeviceLost;
        public event CancelEventHandler DeviceResizing;

        public Device(int adapter, DeviceType deviceType, Control renderWindow, CreateFlags behaviorFlags, PresentParameters presentationParameters)
        {
            throw NoDevice();
        }

        internal static Exception NoDevice()
        {
            return new NotSupportedException("No Direct3D device on this system");
        }

        public Surface CreateOffscreenPlainSurface(int width, int height, Format format, Pool pool)
        {
            throw NoDevice();
        }

        public Surface GetBackBuffer(int swapChain, int backBuffer, BackBufferType type)
        {
            throw NoDevice();
        }

        public bool CheckCooperativeLevel(out int result)
        {
            throw NoDevice();
        }

        public void Reset(PresentParameters presentationParameters)
        {
            throw NoDevice();
        }

        public void BeginScene()
        {
            throw NoDevice();
        }

        public void EndScene()
        {
            throw NoDevice();
        }

        public void Clear(ClearFlags flags, Color color, float zdepth, int stencil)
        {
            throw NoDevice();
        }

        public void StretchRectangle(Surface sourceSurface, Rectangle sourceRectangle, Surface destSurface, Rectangle destRectangle, TextureFilter filter)
        {
            throw NoDevice();
        }

        public void Present()
        {
            throw NoDevice();
        }

        public void Dispose()
        {
        }
    }
}
