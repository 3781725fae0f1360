/*
 * Asks the Windows WinINet function InternetGetConnectedState whether the machine has a
 * connection, and discards the flags it returns.
 */
using System.Runtime.InteropServices;

namespace Welvoro.Comm.Utils {
    public class Internet {
        [DllImport("wininet.dll", CharSet = CharSet.Auto)]
        private extern static bool InternetGetConnectedState(ref ConnectionState lpdwFlags, int dwReserved);

        public static bool IsConnectedToInternet() {
            ConnectionState flags = 0;
            return InternetGetConnectedState(ref flags, 0);
        }
    }
}
