using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UserControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class PathWinProxy.
    /// Implements the <see cref="Welvoro.Comm.Gui.WinProxy.TextBoxAndButtonWinProxy" />
    /// </summary>
    /// <seealso cref="Welvoro.Comm.Gui.WinProxy.TextBoxAndButtonWinProxy" />
    public class PathWinProxy : TextBoxAndButtonWinProxy
    {

        /// <summary>
        /// My browser cache
        /// </summary>
        List<ObjectItemInfo> m_browserCache;
        /// <summary>
        /// My current selected
        /// </summary>
        ObjectItemInfo m_curSelected;
        /// <summary>
        /// My current browser
        /// </summary>
        PathBrowser m_curBrowser;

        /// <summary>
        /// Gets or sets the value.
        /// </summary>
        /// <value>The value.</value>
        public override string Value 
        {
            get 
            {
                // Once an item has been confirmed, Value is that item's path. The text box only
                // ever shows an item label.
                if (m_curBrowser != null && m_curSelected != null)
                    return m_curSelected.ItemPath;

                return ((TextBoxAndButton)m_control).TextBoxCtrl.Text; 
            }
            set 
            {
                TextBoxAndButton control = (TextBoxAndButton)m_control;
 
                if (m_curBrowser == null)
                {
                    control.TextBoxCtrl.Text = value;
                    return;
                }

                // The text box takes the item's label and the browser its path, so Value reads
                // back the path, not the text shown.
                m_curSelected = m_curBrowser.GetItemInfo(value);
                control.TextBoxCtrl.Text = m_curSelected.ItemLabel;

                m_curBrowser.SetSelectedPath(m_curSelected.ItemPath);
            }
        }

        /// <summary>
        /// Gets a value indicating whether [has visible].
        /// </summary>
        /// <value><c>true</c> if [has visible]; otherwise, <c>false</c>.</value>
        public override bool HasVisible 
        { 
            get { return true; } 
        }

        /// <summary>
        /// Gets a value indicating whether [has enabled].
        /// </summary>
        /// <value><c>true</c> if [has enabled]; otherwise, <c>false</c>.</value>
        public override bool HasEnabled 
        { 
            get { return true; } 
        }

        /// <summary>
        /// Gets a value indicating whether [has expanded].
        /// </summary>
        /// <value><c>true</c> if [has expanded]; otherwise, <c>false</c>.</value>
        public override bool HasExpanded 
        { 
            get { return false; } 
        }

        /// <summary>
        /// Gets a value indicating whether [has checked].
        /// </summary>
        /// <value><c>true</c> if [has checked]; otherwise, <c>false</c>.</value>
        public override bool HasChecked 
        { 
            get { return false; } 
        }

        /// <summary>
        /// Gets a value indicating whether this instance has selected.
        /// </summary>
        /// <value><c>true</c> if this instance has selected; otherwise, <c>false</c>.</value>
        public override bool HasSelected 
        { 
            get { return false; } 
        }

        /// <summary>
        /// Gets a value indicating whether [has text font].
        /// </summary>
        /// <value><c>true</c> if [has text font]; otherwise, <c>false</c>.</value>
        public override bool HasTextFont
        {
            get { return true; } 
        }

        /// <summary>
        /// Gets a value indicating whether [has text color].
        /// </summary>
        /// <value><c>true</c> if [has text color]; otherwise, <c>false</c>.</value>
        public override bool HasTextColor 
        { 
            get { return true; } 
        }


        /// <summary>
        /// Initializes a new instance of the <see cref="PathWinProxy"/> class.
        /// </summary>
        public PathWinProxy()
        {
            // No browser exists until the first ActivateElement; until then Value reads and writes
            // the text box directly.
            m_browserCache = new List<ObjectItemInfo>();
            m_curSelected = null;
            m_curBrowser = null;
        }

        /// <summary>
        /// Constructs the controls.
        /// </summary>
        protected override void constructControls()
        {
            base.constructControls();
        }

        /// <summary>
        /// Initializes the visuals.
        /// </summary>
        protected override void initializeControls()
        {
            // After base setup the text box is disabled, so the path changes only through the
            // browse dialog.
            base.initializeControls();

            ((TextBoxAndButton)m_control).TextBoxCtrl.Enabled = false;
        }


        /// <summary>
        /// Called when [button press].
        /// </summary>
        protected override void onButtonPress()
        {
            // The button does not open the browser; it only fires Checked with false.
            ViewSpec.FireChecked(false);
        }

        /// <summary>
        /// Activates the element.
        /// </summary>
        /// <returns><c>true</c> if successful, <c>false</c> otherwise.</returns>
        public override bool ActivateElement()
        {
            TextBoxAndButton control = (TextBoxAndButton)m_control;
            PathViewSpec viewSpec = (PathViewSpec)this.ViewSpec;

            // Collect the values
            viewSpec.GetChoiceInfo(viewSpec.CurrentContext);

            // The browser is created once and reused, so it keeps its state between openings.
            if (m_curBrowser == null)
            {
                m_curBrowser = new PathBrowser();
                m_curBrowser.StartPosition = FormStartPosition.CenterParent;
            }

            // One image per comma-separated resource name, rebuilt on every activation.
            if (!String.IsNullOrEmpty(viewSpec.ImageResources))
            {
                ImageList list = new ImageList();

                foreach (String resource in StringUtilities.SplitByComma(viewSpec.ImageResources))
                {
                    list.Images.Add(viewSpec.CurrentContext.CurrentApplication.GetResourceAsImage(resource));
                }

                m_curBrowser.SetImageList(list);
            }

            // load initial selection
            m_curBrowser.Roots = viewSpec.GetChoiceInfo(viewSpec.CurrentContext);
            // The remembered selection is applied after Roots is replaced, so it refers to the
            // current roots.
            if (m_curSelected != null)
            {
                m_curBrowser.SetSelectedPath(m_curSelected.ItemPath);
            }

            if (m_curBrowser.ShowDialog() == DialogResult.OK)
            {
                string path = m_curBrowser.GetSelectedPath();
                // The shown text is compared before and after. ValueChanged fires only when the
                // label changed, so picking an item with the same label fires nothing.
                string prev = control.TextBoxCtrl.Text;

                Value = path;

                if (prev != control.TextBoxCtrl.Text)
                {
                    ((IValueSpec)(ViewSpec)).FireValueChanged(true);
                }
            }

            // Returns true whether the dialog was confirmed or cancelled.
            return true;
        }

        /// <summary>
        /// Adds the specified child.
        /// </summary>
        /// <param name="child">The child.</param>
        public override void Add(IControlProxy child)
        {
        }

        /// <summary>
        /// Refreshes this instance.
        /// </summary>
        public override void Refresh()
        {
            TextBoxAndButton control = (TextBoxAndButton)m_control;
            PathViewSpec viewSpec = (PathViewSpec)this.ViewSpec;

            base.Refresh();
        }
    }
}
