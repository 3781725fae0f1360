/*
 * A read-only text box with a "..." button that lets the user pick one object of the application
 * in AppComm. A click collects the objects that AppComm.GetCommChildren returns with its flag set
 * and that are instances of ObjectType, offers them in a SelectComm dialog, and on OK with a
 * choice stores it through SelectedItem and raises OnSelected. SelectedItem keeps the object and
 * shows its ToString in the box; setting it from code raises no event.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Forms;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Shows the chosen object and, on its button, offers the application's objects of
    /// ObjectType to choose from.
    /// </summary>
    public class ObjectPickerCtrl : UserControl
    {
        private readonly TextBox m_text;
        private readonly Button m_browse;
        private ICommBase m_selected;

        public event OnSelectCommHandler OnSelected;

        public ObjectPickerCtrl()
        {
            m_text = new TextBox { ReadOnly = true, Dock = DockStyle.Fill };
            m_browse = new Button { Text = "...", Dock = DockStyle.Right, Width = 30 };
            m_browse.Click += browse_Click;
            // The Fill text box is added before the right-docked button because docking lays out
            // from the end of the collection, so the button takes its 30 pixels first and the box
            // fills the rest.
            Controls.Add(m_text);
            Controls.Add(m_browse);
            // One text line tall.
            Height = m_text.PreferredHeight;
            // With ICommBase as the default type, every object collected passes the filter until
            // another type is set.
            ObjectType = typeof(ICommBase);
        }

        /// <summary>The type of the objects offered.</summary>
        public Type ObjectType { get; set; }

        /// <summary>The application whose objects are offered.</summary>
        public IApplicationComm AppComm { get; set; }

        public ICommBase SelectedItem
        {
            get { return m_selected; }
            set
            {
                m_selected = value;
                m_text.Text = value == null ? string.Empty : value.ToString();
            }
        }

        private void browse_Click(object sender, EventArgs e)
        {
            // With no application there is nothing to offer, so the click does nothing.
            if (AppComm == null)
                return;
            using (SelectComm<ICommBase> select = new SelectComm<ICommBase>())
            {
                List<ICommBase> items = new List<ICommBase>();
                foreach (ICommBase comm in AppComm.GetCommChildren<ICommBase>(true))
                {
                    // IsInstanceOfType checks the runtime type, so objects of derived classes and
                    // implementing types pass too.
                    if (ObjectType.IsInstanceOfType(comm))
                        items.Add(comm);
                }
                select.Items = items;
                // Cancel, or OK with nothing chosen, keeps the old selection and raises no event.
                if (select.ShowDialog(FindForm()) == DialogResult.OK && select.SelectedItem != null)
                {
                    SelectedItem = select.SelectedItem;
                    OnSelected?.Invoke(this, m_selected);
                }
            }
        }
    }
}
