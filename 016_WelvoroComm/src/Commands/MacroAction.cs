/*
 * A command with the key "Macro" that carries a macro GUID and a MacroEventStatus. It adds MacroId
 * and Status to the inherited data-argument property list, or starts the list with them when it is
 * empty. It defines no run of its own, so running it uses the inherited behaviour.
 */
using System.ComponentModel;

using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;

namespace Welvoro.Comm.Commands
{
    public class MacroAction : ModelCommand
    {
        private string m_macroId;
        private MacroEventStatus m_status;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.String50)]
        [Category("MacroAction")]
        [Description("")]
        public MacroEventStatus Status
        {
            get { return m_status; }
            set { m_status = value; }
        }
        [StateProperty(Welvoro.Comm.Base.FieldTypes.GUID)]
        public virtual string MacroId
        {
            get { return m_macroId; }
            set { m_macroId = value; }
        }

        public MacroAction()
            : base()
        {
            m_commandKey = "Macro";
            if (!string.IsNullOrEmpty(m_dataArgPropertyNames))
                m_dataArgPropertyNames = m_dataArgPropertyNames + ",MacroId,Status";
            else
                m_dataArgPropertyNames = "MacroId,Status";
        }
    }
}
