using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionSetEnabled Class
    /// </summary>
    public class ActionSetEnabled : ActionGuiCommand {
        /// <summary>
        /// The is enabled
        /// </summary>
        private bool m_isEnabled = true;

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="Enabled" /> is enabled.
        /// </summary>
        /// <value><c>true</c> if enabled; otherwise, <c>false</c>.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ActionSetEnabled")]
        [Description("If the control is enabled.")]
        public bool Enabled {
            get { return m_isEnabled; }
            set { m_isEnabled = value; }
        }

        /// <summary>
        /// Sets the enabled.
        /// </summary>
        /// <param name="enabled">if set to <c>true</c> [enabled].</param>
        /// <param name="context">The context to use.</param>
        protected virtual void setEnabled ( IViewSpec objSpec, bool enabled, Welvoro.Comm.Context.ICommContext context ) {
            // The stored flag is updated before the event is raised so handlers read the new
            // state.
            Enabled = enabled;
            RaiseEvent(objSpec, context);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionSetEnabled" /> class.
        /// </summary>
        public ActionSetEnabled () {
        }
    }
}
