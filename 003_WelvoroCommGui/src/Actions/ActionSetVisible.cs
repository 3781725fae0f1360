using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.Actions {

    /// <summary>
    /// ActionSetVisible Class
    /// </summary>
    public class ActionSetVisible : ActionGuiCommand {

        /// <summary>
        /// The is visible
        /// </summary>
        private bool m_isVisible = true;

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="Visible" /> is visible.
        /// </summary>
        /// <value><c>true</c> if visible; otherwise, <c>false</c>.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ActionSetVisible")]
        [Description("The visibility value of the control.")]
        public bool Visible {
            get { return m_isVisible; }
            set { m_isVisible = value; }
        }

        /// <summary>
        /// Sets the visible.
        /// </summary>
        /// <param name="parentSpec">The parent spec.</param>
        /// <param name="visible">if set to <c>true</c> [visible].</param>
        /// <param name="context">The context to use.</param>
        protected virtual void setVisible ( IViewSpec parentSpec, bool visible, Welvoro.Comm.Context.ICommContext context ) {
            // The stored flag is updated before the event is raised so handlers read the new
            // state.
            Visible = visible;
            RaiseEvent(parentSpec, context);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionSetVisible" /> class.
        /// </summary>
        public ActionSetVisible () {
        }
    }
}
