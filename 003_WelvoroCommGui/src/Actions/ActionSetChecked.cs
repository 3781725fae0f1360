using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionSetChecked Class
    /// </summary>
    public class ActionSetChecked : ActionGuiCommand {
        /// <summary>
        /// The is checked
        /// </summary>
        private bool m_isChecked = true;

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="Checked" /> is checked.
        /// </summary>
        /// <value><c>true</c> if checked; otherwise, <c>false</c>.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ActionSetChecked")]
        [Description("If the control is checked.")]
        public bool Checked {
            get { return m_isChecked; }
            set { m_isChecked = value; }
        }

        /// <summary>
        /// Sets the checked.
        /// </summary>
        /// <param name="objectSpec">The object spec.</param>
        /// <param name="isChecked">if set to <c>true</c> [is checked].</param>
        /// <param name="context">The context to use.</param>
        protected virtual void setChecked ( Interfaces.IViewSpec objectSpec, bool isChecked, Welvoro.Comm.Context.ICommContext context ) {
            // The stored flag is updated before the event is raised so handlers read the new
            // state.
            Checked = isChecked;
            RaiseEvent(objectSpec, context);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionSetChecked" /> class.
        /// </summary>
        public ActionSetChecked () {
        }
    }
}
