/*
 * A form view spec that starts hidden at position 100,100 with a 500×500 size and the CancelOk
 * layout, and builds its control only on activation. activate makes the form visible and, when no
 * control proxy exists yet, rebuilds and refreshes it before base activation. Rebuild runs the
 * "Rebuild" executors, then rebuild, then the "PostRebuild" executors, and finally updates the
 * title. FireDialogClosingResults sends a results string in a "DialogClosingResults" event.
 */
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class SpecialFormViewSpec : FormViewSpec
    {
        #region Private fields
        private bool m_isModal;
        private SpecialFormLayout m_formLayout;
        #endregion

        #region Public Properties

        /// <summary>
        /// Gets or sets the flag indicating whether the dialog is modal or not.
        /// </summary>
        [StateProperty(FieldTypes.Boolean), Category("StandardFormViewSpec"), Description("If true, dialog is modal.")]
        public virtual bool IsModal
        {
            get { return m_isModal; }
            set { m_isModal = value; }
        }

        /// <summary>
        /// The Form Layout type.
        /// </summary>
        [StateProperty(FieldTypes.Text), Category("StandardFormViewSpec"), Description("The Form Layout type.")]
        public virtual SpecialFormLayout FormLayout
        {
            get { return m_formLayout; }
            set { m_formLayout = value; }
        }
        #endregion

        #region Constructors & Destructor
        public SpecialFormViewSpec()
        {
            m_type = ControlTypes.SpecialForm;
            // The form stays hidden until activate sets Visible.
            Visible = false;
            m_windowStartX = 100;
            m_windowStartY = 100;
            m_windowStartWidth = 500;
            m_windowStartHeight = 500;
            m_formLayout = SpecialFormLayout.CancelOk;
        }
        #endregion

        #region ViewSpec Overrides
        protected override bool activate(ICommContext context)
        {
            Visible = true;
            // This is NOT a declarative control, the control is kept as needed, otherwise we just don't build it
            // at all, if its not being Activated, this attribute is mutually exclusive with StaticForm
            if (ControlProxy == null)
            {
                // Happens only while no control proxy exists, such as on the first activation, so
                // later activations reuse the existing control.
                Rebuild(context, true);
                RefreshValues(context, true);
            }
            base.activate(context);
            // Always reports success, whatever base.activate returns.
            return true;
        }

        public override void Rebuild(Welvoro.Comm.Context.ICommContext context, bool recurse)
        {
            // Rebuild executors run before rebuild(context) and PostRebuild executors run after
            // it, each with an empty data dictionary, and the title update comes last.
            runExecutors(context, "Rebuild", new Dictionary<string, object>());
            rebuild(context);
            runExecutors(context, "PostRebuild", new Dictionary<string, object>());
            UpdateCurrentTitle(context);
        }

        protected override void rebuild(ICommContext context)
        {
            base.rebuild(context);
        }

        public override void HandleCommandEvent(Base.ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }

        public virtual void FireDialogClosingResults(string results, bool fireEvent)
        {
            Dictionary<string, object> data = new Dictionary<string, object>();
            // The results string is passed to handlers under the key "DialogResults".
            data["DialogResults"] = results;
            CommandEventArgs e = new CommandEventArgs("DialogClosingResults", buildTarget("DialogClosingResults", CurrentContext), CurrentContext, data);

            FireEvent(e, fireEvent);
        }
        #endregion
    }
}
