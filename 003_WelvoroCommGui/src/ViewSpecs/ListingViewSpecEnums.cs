/*
 * Declares two enums and the EventInfo delegate, which takes a sender comm and CommandEventArgs.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs {
    //--Enums
    public enum ButtonMode {
        /// <summary>
        /// The only member, so it is also 0 and the default.
        /// </summary>
        StandardButtonText
    }
    public enum ListingViewSpecMode {
        Automatic,
        ReadOnly,
        LayoutTable,
        DataGrid
    }
    //--PartialEnums
    //--Delegates
    public delegate void EventInfo(ICommBase sender, CommandEventArgs args);
    //--Interfaces
}
