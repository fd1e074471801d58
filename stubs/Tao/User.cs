// stand-in: Tao.Platform.Windows.User. Under Mono a window's device context is not had; the window
// handle itself serves as the (stand-in) device context.
using System;

namespace Tao.Platform.Windows
{
    public static class User
    {
        public static IntPtr GetDC(IntPtr windowHandle)
        {
            return windowHandle;
        }

        public static bool ReleaseDC(IntPtr windowHandle, IntPtr deviceContext)
        {
            return deviceContext != IntPtr.Zero;
        }
    }
}
