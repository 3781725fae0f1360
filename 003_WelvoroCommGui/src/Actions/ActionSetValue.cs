using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System.ComponentModel;

namespace Welvoro.Comm.Gui.Actions {
    /// <summary>
    /// ActionSetValue Class
    /// </summary>
    public class ActionSetValue : ActionGuiCommand {
        string m_isValue;
        
        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        /// <value>The value.</value>
        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("ActionSetValue")]
        [Description("The value of the control.")]
        public string Value {
            get { return m_isValue; }
            set { m_isValue = value; }
        }


        /// <summary>
        /// Sets the value.
        /// </summary>
        /// <param name="value">The value.</param>
        /// <param name="context">The context to use.</param>
        protected virtual void setValue( IViewSpec objSpec, string value, Welvoro.Comm.Context.ICommContext context ) {
            // The stored value is updated before the event is raised so handlers read the new
            // value.
            Value = value;
            RaiseEvent(objSpec, context);
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ActionSetValue" /> class.
        /// </summary>
        public ActionSetValue () {
        }
    }
}
