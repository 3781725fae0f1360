using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;

namespace Welvoro.Comm.Gui.ViewSpecGroups
{
    /// <summary>
    /// A comm wrapper for embedding a method and an execution button in a comm.
    /// </summary>
    public class MethodViewSpec : ComboAndButtonViewSpec
    {

        #region Class Data
        /// <summary>
        /// The assembly name and description fields start empty and are not read anywhere in this
        /// class.
        /// </summary>
        private string m_assemblyName = string.Empty;
        private string m_aboutDesc = string.Empty;
        #endregion Class Data

        #region Constructors
        public MethodViewSpec()
        {
        }
        #endregion Constructors
    }
}
