/*
 * Declares the file-dialog kinds and group selector layouts for the view specs in this namespace.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs {
    //--Enums
    public enum FileViewSpecType {
        /// <summary>
        /// OpenFile is 0 and so the default.
        /// </summary>
        OpenFile,
        SaveFile,
        ChooseDirectory,
        URL
    }
    public enum GroupSelectorLayout {
        /// <summary>
        /// VerticalDisabledVisibleLayout1 is 0, the default.
        /// </summary>
        VerticalDisabledVisibleLayout1,
        TableLayout
    }
    //--PartialEnums
    //--Delegates
    //--Interfaces
}
