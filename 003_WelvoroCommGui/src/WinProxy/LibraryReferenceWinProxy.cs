using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Field that shows a referenced library document as "Name [Type]" in a read-only text box,
    /// with a button beside it; Value is the document's GUID.
    /// </summary>
    public class LibraryReferenceWinProxy : TextBoxAndButtonWinProxy, IReferenceLink
    {
        private IDocumentComm m_currentObj;
        /// <summary>
        /// Set while the proxy writes the display text itself, so TextBoxCtrl_TextChanged does not
        /// report that write as a user change.
        /// </summary>
        private bool m_suppressValueChange;

        /// <summary>
        /// This is the guid of the reference.
        /// </summary>
        public override string Value
        {
            get
            {
                // An unset reference reads back as an empty string, never null.
                if (m_currentObj != null)
                {
                    return m_currentObj.GUID;
                }
                else
                {
                    return string.Empty;
                }
            }
            set
            {
                // Look up the GUID to see if the string is valid.
                var list = SearchManager.Instance.PathSearch(value, ViewSpec.CurrentContext);
                TextBoxAndButton cont = (TextBoxAndButton)m_control;
                if (list.Count > 0)
                {
                    // The display text is written under the suppress flag so the change handler
                    // does not re-enter the value path.
                    m_suppressValueChange = true;
                    m_currentObj = (IDocumentComm)list[0];
                    cont.TextBoxCtrl.Text = m_currentObj.Name + " [" + m_currentObj.Type + "]";
                    m_suppressValueChange = false;
                }
                else
                {
                    // No match clears the reference but leaves the old display text in the box, so
                    // Value then reads as empty while the text still names the previous document.
                    m_currentObj = null;
                }
            }
        }


        /// <summary>
        ///     Indicates whether this object can have value of type visible.
        /// </summary>
        public override bool HasVisible
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type enabled.
        /// </summary>
        public override bool HasEnabled
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type expanded.
        /// </summary>
        public override bool HasExpanded
        {
            get { return false; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type checked.
        /// </summary>
        public override bool HasChecked
        {
            get { return false; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type selected.
        /// </summary>
        public override bool HasSelected
        {
            get { return false; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type text font.
        /// </summary>
        public override bool HasTextFont
        {
            get { return true; }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type text color.
        /// </summary>
        public override bool HasTextColor
        {
            get { return true; }
        }

        #region IReferenceLink Implementation

        /// <summary>
        /// Convenience wrapper for Value.
        /// </summary>
        public IDocumentComm ReferenceObject
        {
            get { return m_currentObj; }
            set
            {
                // Raised before assigning so the text change below is not forwarded as an edit; it
                // must be cleared again at the end or later edits would be swallowed.
                m_suppressValueChange = true;
                m_currentObj = value;
                TextBoxAndButton cont = (TextBoxAndButton)m_control;
                if (m_currentObj == null)
                {
                    // Null clears the box, so ReferenceObject and the text stay in step.
                    cont.TextBoxCtrl.Text = "";
                }
                else
                {
                    cont.TextBoxCtrl.Text = m_currentObj.Name + " [" + m_currentObj.Type + "]";
                }
                m_suppressValueChange = false;
            }
        }
        #endregion

        protected override void constructControls()
        {
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
            TextBoxAndButton cont = (TextBoxAndButton)m_control;
            // The text box is disabled because the reference is chosen through the button, not
            // typed.
            cont.TextBoxCtrl.Enabled = false;
            cont.AutoSize = false;
        }

        /// <summary>
        /// Derived classes will override this function.
        /// </summary>
        protected override void onButtonPress()
        {
            // The button press is passed on as a Checked(false) event on the view spec rather than
            // handled here.
            ViewSpec.FireChecked(false);
        }

        #region IControlProxy Implementation
        /// <returns> true if we fully handled this element, false if we should do something else with it. </returns>
        public override bool ActivateElement()
        {
            TextBoxAndButton cont = (TextBoxAndButton)m_control;
            LibraryReferenceViewSpec spec = (LibraryReferenceViewSpec)ViewSpec;

            // Always reports the element as fully handled.
            return true;
        }

        /// <summary>
        ///     Add the child input node to this container.
        /// </summary>
        /// <param name="child"> A backpointer to the child input node. Also available via child.ViewSpec. </param>
        public override void Add(IControlProxy child)
        {
        }

        /// <summary>
        ///     Update this element and all of its children if it is dynamic.
        /// </summary>
        public override void Refresh()
        {
            TextBoxAndButton cont = (TextBoxAndButton)m_control;
            LibraryReferenceViewSpec spec = (LibraryReferenceViewSpec)ViewSpec;

            base.Refresh();
        }
        #endregion

        #region Windows Specific Events

        protected override void TextBoxCtrl_TextChanged(object sender, System.EventArgs e)
        {
            // Only edits not made by this proxy reach the base handler.
            if (m_suppressValueChange == false)
            {
                base.TextBoxCtrl_TextChanged(sender, e);
            }
        }
        #endregion
    }
}
