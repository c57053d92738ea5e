using System;
using System.Windows.Forms;

namespace RevitTCPServerPlugin
{
    /// <summary>
    /// Window Handle
    /// </summary>
    public class WindowHandle : IWin32Window
    {
        private IntPtr _hwnd;
        /// <summary>
        /// Construcor
        /// </summary>
        /// <param name="h"></param>
        public WindowHandle(IntPtr h)
        {
            // The handle is only wrapped; this class never owns or releases the window.
            _hwnd = h;
        }

        public IntPtr Handle
        {
            get { return _hwnd; }
        }
    }
}
