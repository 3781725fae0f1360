/*
 * Holds the preview build label as a single compile-time string constant.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.CoolSim
{
    // ----------------------------------------------------------------------------------------
    //   PreviewBuild
    // ----------------------------------------------------------------------------------------
    public static class PreviewBuild
    {
        /// <summary>
        /// Because the string is const, it is copied into every assembly that reads it at compile
        /// time. Changing it therefore requires those callers to be rebuilt.
        /// </summary>
        public const string Label = "5.4.180 preview 12";
    }
}
