/*
 * Describes an about box as a form view spec that keeps an assembly name and a description as text
 * state values. Activation checks whether a control proxy exists yet. If none does, it runs the
 * full set-up sequence before handing over to the base activation, so the first activation builds
 * and fills the dialog and later ones only reactivate it.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using System.ComponentModel;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.Comm.Gui.ViewSpecGroups
{
    public class AboutDialogViewSpec : FormViewSpec
    {
        [Description("...")]
        [Category("AboutDialogViewSpec")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AssemblyName
        {
            get { return m_assemblyName; }
            set { m_assemblyName = value; }
        }

        [Description("...")]
        [Category("AboutDialogViewSpec")]
        [StateProperty(FieldTypes.Text)]
        public virtual string AboutDescription
        {
            get { return m_aboutDesc; }
            set { m_aboutDesc = value; }
        }

        /// <summary>
        /// Both fields start as empty strings rather than null, so AssemblyName and
        /// AboutDescription return empty text until something is assigned.
        /// </summary>
        private string m_assemblyName = string.Empty;
        private string m_aboutDesc = string.Empty;
        
        public AboutDialogViewSpec()
        {
            m_type = ControlTypes.AboutBox;
        }

        protected override bool activate(ICommContext context)
        {
            // A null ControlProxy marks a dialog that has not been built. The six calls then run
            // in this fixed order with recursion on, and the method returns true whichever path
            // was taken.
            if (ControlProxy == null)
            {
                InitializeSpec(context, true);
                UpdateSpec(context, true);
                Rebuild(context, true);
                InitializeControl(context, true);
                Reset(context, true);
                RefreshValues(context, true);
            }
            base.activate(context);
            return true;
        }
    }
}
