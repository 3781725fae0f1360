/*
 * Shows a wait or app-starting cursor from construction until Dispose, which also clears the
 * application-wide wait cursor that applicationCursor optionally turns on.
 */
using System;
using System.Windows.Forms;

namespace Welvoro.CoolSim.Forms.Models
{
    public class CursorWait : IDisposable
    {
        public CursorWait(bool appStarting = false, bool applicationCursor = false)
        {
            Cursor.Current = appStarting ? Cursors.AppStarting : Cursors.WaitCursor;
            if (applicationCursor)
            {
                Application.UseWaitCursor = true;
            }
        }

        public void Dispose()
        {
            Cursor.Current = Cursors.Default;
            Application.UseWaitCursor = false;
        }
    }
}
