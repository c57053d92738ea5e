/*
 * Holds window placement data: flags, show command, minimized and maximized positions and the
 * normal rectangle. Default returns a zeroed value whose length is set to its marshaled byte size.
 */
using System.Drawing;
using System.Runtime.InteropServices;

namespace RevitTCPServerPlugin
{
    public struct WINDOWPLACEMENT
    {
        public int length;
        public int flags;
        public int showCmd;
        public Point ptMinPosition;
        public Point ptMaxPosition;
        public Rectangle rcNormalPosition;

        public static WINDOWPLACEMENT Default
        {
            get
            {
                var result = new WINDOWPLACEMENT();
                result.length = Marshal.SizeOf(result);
                return result;
            }
        }
    }
}
