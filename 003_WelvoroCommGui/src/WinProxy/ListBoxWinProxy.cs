using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// List box proxy whose value is a list of atom lists, one item per inner list.
    /// </summary>
    public class ListBoxWinProxy : WinFormsProxy, IValue< IAtomListList >
    {
        private ExtendedListBox m_listbox;
        private bool m_isListBoxAttached;

        [Category("DEBUG")]
        [Description("Debugging information.")]
        public bool IsListboxAttached
        {
            get { return m_isListBoxAttached; }
        }
        /// <summary>
        /// Duplicate of the last value set; the getter refills it from the list box, so reading
        /// Value before any set returns null.
        /// </summary>
        private IAtomListList m_copy;

        /// <summary>
        /// A vector of image names.
        /// </summary>
        protected List<String> m_imageNames;

        /// <summary>
        ///     Indicates whether this object can have a label.
        /// </summary>
        public override bool CanHaveLabel
        {
            get
            {
                return false;
            }
        }

        /// <summary>
        ///     Indicates whether this object can have value of type visible.
        /// </summary>
        public override bool HasVisible { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type enabled.
        /// </summary>
        public override bool HasEnabled { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type expanded.
        /// </summary>
        public override bool HasExpanded { get { return false; } }

        /// <summary>
        ///     Indicates whether this object can have value of type checked.
        /// </summary>
        public override bool HasChecked { get { return false; } }

        /// <summary>
        ///     Indicates whether this object can have value of type selected.
        /// </summary>
        public override bool HasSelected { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type text font.
        /// </summary>
        public override bool HasTextFont { get { return true; } }

        /// <summary>
        ///     Indicates whether this object can have value of type text color.
        /// </summary>
        public override bool HasTextColor { get { return true; } }

        /// <summary>
        /// Indicates whether this object has mouse events.
        /// </summary>
        public override bool HasMouseEvents
        {
            get { return true; }
        }

        /// <summary>
        /// Fires event during the move operation of a mouse.  This can be VERY frequent.
        /// </summary>
        public override bool HasMouseMoveEvents
        {
            get { return false; }
        }


        /// <summary>
        /// Provides notification of keystrokes.
        /// </summary>
        public override bool HasKeyStrokeEvents
        {
            get { return true; }
        }


        /// <summary>
        /// Indicates whether this object can initiate a drag and drop operation.
        /// </summary>
        public override bool CanInitiateDragAndDrop
        {
            get
            {
                return true;
            }
        }


        public IAtomListList Value
        {
            get
            {
                if ( m_control is ExtendedListBox )
                {
                    ExtendedListBox listbox = (ExtendedListBox)m_control;
                    if ( m_copy != null )
                    {
                        // The same copy object is cleared and refilled on each read, so a
                        // previously returned value changes with later reads.
                        m_copy.ClearAll();
                        foreach( IAtomList list in listbox.GetData() )
                        {
                            m_copy.Add( list );
                        }
                        return m_copy;
                    }
                }
                return null;
            }
            set
            {
                if ( m_control is ExtendedListBox )
                {
                    ExtendedListBox listbox = (ExtendedListBox)m_control;
                    // The incoming value is duplicated so list box edits do not touch the caller's
                    // object; a null value throws here.
                    m_copy = (IAtomListList)value.Duplicate( value.Name );
                    listbox.ClearAllItems();
                    foreach( IAtomList list in m_copy )
                    {
                        listbox.AddCommDataItem( list );
                    }
                }
            }
        }
        public object RawValue
        {
            get
            {
                return this.Value;
            }
            set
            {
                this.Value = (IAtomListList)value;
            }
        }
        public string StringValue
        {
            get
            {
                // Value is null before the first set; an empty string is returned then.
                IAtomListList value = Value;
                return value == null ? string.Empty : value.ToString();
            }
            set
            {
            }
        }

        /// <summary>
        /// Constructor creates the list of image names.
        /// </summary>
        public ListBoxWinProxy()
        {
            m_imageNames = new List<string>();
        }

        protected override void constructControls()
        {
            m_listbox = new ExtendedListBox();
            // Layout stays suspended until DoLayout resumes it with this id.
            m_suspendId = m_listbox.MonitoredSuspendLayout();
            m_control = m_listbox;
            base.constructControls();
        }

        protected override void initializeControls()
        {
            base.initializeControls();
        }

        /// <summary>
        /// Attaches the events for this control proxy.
        /// </summary>
        /// <param name="attacher"></param>
        public override void AttachEvents(ControlProxyMethods attacher)
        {
            base.AttachEvents(attacher);
            // The flag keeps the handler from being attached twice when AttachEvents is called
            // repeatedly.
            if (CanAttach() && m_isListBoxAttached == false)
            {
                m_isActive = true;
                m_isListBoxAttached = true;
                m_listbox.SelectedIndexChanged += new EventHandler(listbox_SelectedIndexChanged);
            }
        }

        /// <summary>
        /// Detaches the events for this control proxy.
        /// </summary>
        /// <param name="detacher"></param>
        public override void DetachEvents(ControlProxyMethods detacher)
        {
            base.DetachEvents(detacher);
            if (CanDetach() && m_isListBoxAttached)
            {
                m_isActive = false;
                m_isListBoxAttached = false;
                // Removing a new delegate works because delegates to the same method on the same
                // target compare equal.
                m_listbox.SelectedIndexChanged -= new EventHandler(listbox_SelectedIndexChanged);
            }
        }

        private void listbox_SelectedIndexChanged(object sender, EventArgs e)
        {
            ExtendedListBox listbox = (ExtendedListBox)m_control;
            // The selection is copied to the proxy before firing Selected, so listeners see the
            // new index.
            this.SelectedIndex = listbox.SelectedIndex;
            this.Selected = true;
            ViewSpec.FireSelected(true);
        }
        public override void DoLayout()
        {
            m_listbox.MonitoredResumeLayout( m_suspendId );
            base.DoLayout();
        }
    }
}
