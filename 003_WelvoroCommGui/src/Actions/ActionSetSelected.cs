using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionSetSelected Class
    /// </summary>
    public class ActionSetSelected : ActionGuiCommand {
        /// <summary>
        /// The is selected
        /// </summary>
        private bool m_isSelected = true;

        /// <summary>
        /// Gets or sets a value indicating whether this <see cref="Selected" /> is selected.
        /// </summary>
        /// <value><c>true</c> if selected; otherwise, <c>false</c>.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("ActionSetSelected")]
        [Description("The selection value of the control.")]
        public bool Selected {
            get { return m_isSelected; }
            set { m_isSelected = value; }
        }

        /// <summary>
        /// Sets the selected.
        /// </summary>
        /// <param name="parentSpec">The parent spec.</param>
        /// <param name="selected">if set to <c>true</c> [selected].</param>
        /// <param name="context">The context to use.</param>
        protected virtual void setSelected ( Interfaces.IViewSpec parentSpec, bool selected, Welvoro.Comm.Context.ICommContext context ) {
            // The stored flag is updated before the event is raised so handlers read the new
            // state.
            Selected = selected;
            RaiseEvent(parentSpec, context);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionSetSelected" /> class.
        /// </summary>
        public ActionSetSelected () {
        }
    }
}
