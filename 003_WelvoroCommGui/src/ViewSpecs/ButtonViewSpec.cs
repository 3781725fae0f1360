/*
 * Extends the boolean spec into a button with image, toggle, split, selection and link flags, and
 * reacts to three events. A checked menu item that names this button as its buddy becomes the
 * button's selection; the proxy is then reset and refreshed and Selected is fired. A self-sent
 * ValueChanged from a spec named Location opens a session dialog. A Pressed from a button spec
 * named CloseTabButton hides and resets a TabViewSpec. FirePressed builds its sender id the same
 * way as FireValueChanged.
 */
using System;
using System.ComponentModel;
using System.Linq;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;



namespace Welvoro.Comm.Gui.ViewSpecs
{
    /*==========================================================================
     * CLASS ButtonViewSpec
     */
    public class ButtonViewSpec : BooleanViewSpec
    {
        #region Protected fields ============================================
        private bool m_hasImage;
        private bool m_canToggle;
        private bool m_isSplitButton;
        private bool m_isSelectionButton;
        private bool m_isLinkButton;
        #endregion

        #region Public properties ============================================
        [StateProperty(FieldTypes.Boolean)]
        [Category("ButtonViewSpec")]
        [Description( "Does this button have an image?")]
        public virtual bool HasImage
        {
            get { return m_hasImage; }
            set { m_hasImage = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ButtonViewSpec")]
        [Description( "Can this button toggle?")]
        public virtual bool CanToggle
        {
            get { return m_canToggle; }
            set { m_canToggle = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ButtonViewSpec")]
        [Description( "Is this a split button?" )]
        public virtual bool IsSplitButton
        {
            get { return m_isSplitButton; }
            set { m_isSplitButton = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("ButtonViewSpec")]
        [Description("Do we show the selected item image and text?")]
        public virtual bool IsSelectionButton
        {
            get { return m_isSelectionButton; }
            set { m_isSelectionButton = value; }
        }
        [StateProperty(FieldTypes.Boolean)]
        [Category("ButtonViewSpec")]
        [Description("Do we show the selected item as hyperlink?")]
        public virtual bool IsLinkButton
        {
            get { return m_isLinkButton; }
            set { m_isLinkButton = value; }
        }

        /// <summary>
        /// Plain auto-property; unlike the flags above, it carries no StateProperty attribute.
        /// </summary>
        public bool StaysOnToolbar { get; set; }
        #endregion

        #region Constructors ============================================
        public ButtonViewSpec() : base()
        {
            m_type = ControlTypes.Button;
            LeftMargin = RightMargin = TopMargin = BottomMargin = 0;
            LeftPadding = RightPadding = TopPadding = BottomPadding = 1;
            // Dock is set after the base constructor; the margins and padding repeat the boolean
            // defaults.
            Dock = AlignmentTypes.None;
        }

        #endregion


        /*----------------------------------------------------------------------
         * Methods
         */
        #region Overrides ==================================================== 
        public override void InitializeSpec( ICommContext context, bool recurse )
        {
            base.InitializeSpec( context, recurse );
        }

        public override void HandleCommandEvent( ICommBase sender, CommandEventArgs args )
        {
            // Only menu items paired to this button through BuddyId are considered. A checked item
            // not among the children returned by GetCommChildren(true) falls through with no
            // handling, not even the base handler.
            if ( args.CommandName == "Checked" && ( (sender is MenuItemViewSpec) && ( (MenuItemViewSpec)sender ).BuddyId == GUID ) )
            {
                var pvs = GetCommChildren<MenuItemViewSpec>( true );
                // do we have this child
                if (pvs.Contains((MenuItemViewSpec) sender))
                {
                    // The selection is taken from the item's position in its parent and from its
                    // GUID; both HasSetSelected flags on the proxy are cleared before Reset and
                    // Refresh.
                    SelectedIndex = sender.GetIndexInParent();
                    SelectedId = (sender as IGuidComm).GUID;
                    ControlProxy.HasSetSelectedIndex = false;
                    ControlProxy.HasSetSelectedId = false;
                    ControlProxy.Reset();
                    ControlProxy.Refresh();
                    FireSelected( true );
                    
                        return;
                }
            }
            else if ( args.CommandName == "ValueChanged" && ( sender == this ) )
            {
                // The sender is this spec here; the dialog is shown modally and the base handler,
                // including the value apply, is skipped.
                if ( sender.Name == "Location" )
                {
                    var f = new SessionForm( args.Context );
                    f.ShowDialog();
                    return;
                }
                base.HandleCommandEvent( sender, args );
            }
            else if ( args.CommandName == "Pressed" && ( sender is ButtonViewSpec ) )
            {
                // Any button spec can send Pressed; for one named CloseTabButton, the TabViewSpec
                // returned by GetCommParent is hidden and reset with recurse true, and the base
                // handler is skipped.
                if ( sender.Name == "CloseTabButton" )
                {
                    var document = GetCommParent<TabViewSpec>();
                    document.Visible = false;
                    document.Reset( args.Context, true );
                    return;
                    
                }

                base.HandleCommandEvent( sender, args );
            }
            else
                base.HandleCommandEvent( sender, args );
        }
        /// <summary>
        /// The key Checked carries the proxy's string value and is omitted when the proxy has no
        /// value; the sender id is the GUID, or the GUID and BuddyId joined by a comma.
        /// </summary>
        public virtual void FirePressed( bool fireEvent )
        {
            var dict = new Dictionary<string, object>();
            if ( ControlProxy is IValue )
            {
                dict.Add( "Checked", ( (IValue)ControlProxy ).StringValue );
            }
            var senderId = GUID;
           if (!string.IsNullOrEmpty ( this.BuddyId) )
            {
                senderId = GUID + "," + BuddyId;
            }
            var args = new CommandEventArgs( "Pressed", senderId,CurrentContext, dict );
            FireEvent( args, fireEvent );
        }
        #endregion

    }
}
