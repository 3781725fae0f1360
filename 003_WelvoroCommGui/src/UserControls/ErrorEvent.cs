/*
 * Holds one error message string as a settable property.
 */
using System;

namespace Welvoro.Comm.Gui.UserControls
{
    internal class ErrorEvent
    {
        public String Error { get; set; }
    }
}
