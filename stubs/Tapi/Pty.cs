// Stand-in for the telephony library the samples import: the pseudo-terminal of a data call.
using System;
using System.Runtime.InteropServices;

namespace Traysoft.AddTapi
{
    static class Pty
    {
        [DllImport("libc")] static extern int posix_openpt(int flags);
        [DllImport("libc")] static extern int grantpt(int fd);
        [DllImport("libc")] static extern int unlockpt(int fd);
        [DllImport("libc")] static extern IntPtr ptsname(int fd);
        [DllImport("libc")] static extern int tcgetattr(int fd, byte[] termios);
        [DllImport("libc")] static extern void cfmakeraw(byte[] termios);
        [DllImport("libc")] static extern int tcsetattr(int fd, int when, byte[] termios);
        [DllImport("libc")] static extern int poll(int[] fds, IntPtr count, int timeout);
        [DllImport("libc")] static extern IntPtr read(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc")] static extern IntPtr write(int fd, byte[] buffer, IntPtr count);
        [DllImport("libc", EntryPoint = "close")] internal static extern int Close(int fd);

        // Opens a pseudo-terminal in raw mode; returns its master and names its slave.
        internal static int Open(out string slave)
        {
            const int O_RDWR = 2, O_NOCTTY = 0x100;
            int master = posix_openpt(O_RDWR | O_NOCTTY);
            byte[] termios = new byte[256];
            if ((master < 0) || (grantpt(master) != 0) || (unlockpt(master) != 0) || (tcgetattr(master, termios) != 0))
                throw new TapiException("No pseudo-terminal for the data call.");
            cfmakeraw(termios);
            tcsetattr(master, 0, termios);
            slave = Marshal.PtrToStringAnsi(ptsname(master));
            return master;
        }

        // Waits a tenth of a second at most: 0 when nothing came, -1 once the slave is gone.
        internal static int Read(int master, byte[] buffer)
        {
            const int POLLIN = 1;
            if (poll(new[] { master, POLLIN }, (IntPtr)1, 100) <= 0)
                return 0;
            return read(master, buffer, (IntPtr)buffer.Length).ToInt32();
        }

        internal static void Write(int master, byte[] buffer, int count)
        {
            write(master, buffer, (IntPtr)count);
        }
    }
}
