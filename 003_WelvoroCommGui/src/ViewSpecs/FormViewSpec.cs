/*
 * Describes a top-level form window as state properties. These cover where and how big it starts
 * (start coordinates and size, edge percentages, maximized, centered, chosen screen), its title
 * and icon, opacity, topmost and taskbar flags. Launchable methods refresh the displayed title and
 * hide or force-close the window through a proxy that implements IForm. FireWindowChanged and
 * FireWindowClosed raise commands to a target from buildTarget. A WindowChanged raised by this
 * same spec returns through HandleCommandEvent and applies the window's values without reaching
 * the base handler. CreateStateApplier makes the proxy update its values before the base builds
 * the applier.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Singletons;

using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class FormViewSpec : NodeViewSpec, IFormViewSpec
    {
        protected string m_title;
        /// <summary>
        /// Holds the title resolved by UpdateCurrentTitle, kept apart from the scripted Title it
        /// may fall back from.
        /// </summary>
        protected string m_currentTitle;
        protected int m_windowStartX;
        protected int m_windowStartY;
        protected int m_windowStartWidth;
        protected int m_windowStartHeight;
        /// <summary>
        /// The four edge percentages each default to 5 in the constructor.
        /// </summary>
        protected double m_windowStartLeftPercent;
        protected double m_windowStartTopPercent;
        protected double m_windowStartRightPercent;
        protected double m_windowStartBottomPercent;
        protected ParseTypes m_titleParseType;
        protected bool m_windowStartMaximized;
        protected bool m_isPrimaryScreen;
        protected bool m_windowStartCentered;
        protected bool m_windowStartMaximizedInSecondScreen;
        protected string m_titleIconResource;
        protected string m_screenId;
        /// <summary>
        /// Screen numbers kept as integers and exposed through ScreenExclusionList as one
        /// comma-joined string.
        /// </summary>
        private List<int> m_screenExclusionList;
        protected int m_borderWidth;
        /// <summary>
        /// Property names kept as a list and exposed through PropertiesForResults as one
        /// comma-joined string.
        /// </summary>
        private List<string> m_propertiesForResults;
        protected double m_opacity;
        protected bool m_isTopMost;
        protected bool m_showInTaskbar;

		[StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, dialog is topmost, on top of all.")]
        public virtual bool IsTopMost
        {
            get { return m_isTopMost; }
            set { m_isTopMost = value; }
        }

		[StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, show dialog in taskbar.")]
        public virtual bool ShowInTaskbar
        {
            get { return m_showInTaskbar; }
            set { m_showInTaskbar = value; }
        }

        /// <summary>
        /// The forms transparency.
        /// </summary>
        [StateProperty(FieldTypes.Double)]
        [Category("Form"), Description("The forms transparency.")]
        public virtual double Opacity
        {
            get { return m_opacity; }
            set { m_opacity = value; }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("Form"), Description(".")]
        public virtual double WindowStartLeftPercent
        {
            get { return m_windowStartLeftPercent; }
            set { m_windowStartLeftPercent = value; }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("Form"), Description(".")]
        public virtual double WindowStartTopPercent
        {
            get { return m_windowStartTopPercent; }
            set { m_windowStartTopPercent = value; }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("Form"), Description(".")]
        public virtual double WindowStartRightPercent
        {
            get { return m_windowStartRightPercent; }
            set { m_windowStartRightPercent = value; }
        }

        [StateProperty(FieldTypes.Double)]
        [Category("Form"), Description(".")]
        public virtual double WindowStartBottomPercent
        {
            get { return m_windowStartBottomPercent; }
            set { m_windowStartBottomPercent = value; }
        }

        /// <summary>
        /// The startup x position.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("Form"), Description("The startup x position.")]
        public virtual int WindowStartX
        {
            get { return m_windowStartX; }
            set { m_windowStartX = value; }
        }

        /// <summary>
        /// The startup y position.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("Form"), Description("The startup y position.")]
        public virtual int WindowStartY
        {
            get { return m_windowStartY; }
            set { m_windowStartY = value; }
        }

        /// <summary>
        /// The startup width.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("Form"), Description("The startup width.")]
        public virtual int WindowStartWidth
        {
            get { return m_windowStartWidth; }
            set { m_windowStartWidth = value; }
        }

        /// <summary>
        /// The startup height.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("Form"), Description("The startup height.")]
        public virtual int WindowStartHeight
        {
            get { return m_windowStartHeight; }
            set { m_windowStartHeight = value; }
        }

        /// <summary>
        /// If true, start up form maximized.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, start up form maximized.")]
        public virtual bool WindowStartMaximized
        {
            get { return m_windowStartMaximized; }
            set { m_windowStartMaximized = value; }
        }

        /// <summary>
        /// If true, start up form maximized.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, start up form maximized.")]
        public virtual bool WindowStartMaximizedInSecondScreen
        {
            get { return m_windowStartMaximizedInSecondScreen; }
            set { m_windowStartMaximizedInSecondScreen = value; }
        }

        /// <summary>
        /// If true, start up form centered.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, start up form centered.")]
        public virtual bool WindowStartCentered
		{
            get { return m_windowStartCentered;}
            set { m_windowStartCentered = value;}
        }

        /// <summary>
        /// The width of frame.
        /// </summary>
        [StateProperty(FieldTypes.Integer)]
        [Category("Form"), Description("The width of frame.")]
        public virtual int BorderWidth
        {
            get { return m_borderWidth; }
            set { m_borderWidth = value; }
        }

        /// <summary>
        /// If true, window is in primary screen.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        [Category("Form"), Description("If true, window is in primary screen.")]
        public virtual bool IsPrimaryScreen
        {
            get { return m_isPrimaryScreen; }
            set { m_isPrimaryScreen = value; }
        }

        /// <summary>
        /// The screen id to display into.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("The screen id to display into.")]
        public virtual string ScreenId
        {
            get { return m_screenId; }
            set { m_screenId = value; }
        }

        /// <summary>
        /// The parsing method of the title.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("The parsing method of the title.")]
        public virtual ParseTypes TitleParseType
        {
            get { return m_titleParseType; }
            set { m_titleParseType = value; }
        }

        /// <summary>
        /// The scripted name for the title.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("The scripted name for the title.")]
        public virtual string Title
        {
            get { return m_title; }
            set { m_title = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("")]
        public virtual string ScreenExclusionList
        {
            get { return ArrayUtilities.JoinIntListByComma(m_screenExclusionList); }
            // The setter replaces the whole list with whatever the comma-separated text parses to.
            set { m_screenExclusionList = ArrayUtilities.SplitIntListByComma(value); }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("")]
        public virtual string PropertiesForResults
        {
            get { return StringUtilities.JoinByComma(m_propertiesForResults); }
            set { m_propertiesForResults = StringUtilities.SplitByComma(value); }
        }

        /// <summary>
        /// Filename of window icon resource.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("Form"), Description("Filename of window icon resource.")]
        public virtual string TitleIconResourceId
        {
            get { return m_titleIconResource; }
            set { m_titleIconResource = value; }
        }

        /// <summary>
        /// Unlike Title, this carries no StateProperty attribute and is only filled in by
        /// UpdateCurrentTitle or direct assignment.
        /// </summary>
        public virtual string CurrentTitle
        {
            get { return m_currentTitle; }
            set { m_currentTitle = value; }
        }

        /// <summary>
        /// Start position and size default to -32768 rather than 0, the percentages to 5, and
        /// opacity to fully opaque 1.0. The window starts on the primary screen, and ShowInTaskbar
        /// and WindowStartMaximizedInSecondScreen stay false. Both lists start empty, so their
        /// getters have a list to join before any setter runs.
        /// </summary>
        public FormViewSpec()
        {
            m_type = ControlTypes.Form;

			m_windowStartX = -32768;
			m_windowStartY = -32768;
			m_windowStartWidth = -32768;
			m_windowStartHeight = -32768;

            m_windowStartLeftPercent = 5;
            m_windowStartTopPercent = 5;
            m_windowStartRightPercent = 5;
            m_windowStartBottomPercent = 5;
			m_windowStartMaximized = false;
            m_windowStartCentered = false;
            m_isPrimaryScreen = true;
            m_isTopMost = false;

			m_opacity = 1.0;

            m_screenExclusionList = new List<int>();

            m_propertiesForResults = new List<string>();
        }

        /// <summary>
        /// Uses the scripted Title, falling back to Label only when Title is null or empty. For
        /// example, Title "" and Label "Setup" give CurrentTitle "Setup". TitleParseType is not
        /// applied here.
        /// </summary>
        [LaunchableMethod("Form")]
        public virtual void UpdateCurrentTitle(ICommContext context)
        {
            string title = Label;
            if (!string.IsNullOrEmpty(Title))
            {
                title = Title;
            }
            CurrentTitle = title;
        }

        /// <summary>
        /// Does nothing when there is no proxy or the proxy does not implement IForm; ForceClose
        /// below follows the same rule.
        /// </summary>
        [LaunchableMethod("Form")]
        public virtual void Hide(ICommContext context)
        {
            if (this.ControlProxy is IForm)
            {
                ((IForm)this.ControlProxy).Hide();
            }
        }
		
        [LaunchableMethod("Form")]
        public virtual void ForceClose(ICommContext context)
        {
            if (this.ControlProxy is IForm)
            {
                ((IForm)this.ControlProxy).ForceClose();
            }
        }

        /// <summary>
        /// A WindowChanged raised by this spec itself applies values non-recursively and stops
        /// here. Any other command, or one from another sender, goes to the base handler.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "WindowChanged" &&
                sender == this)
            {
                ApplyValues(args.Context, false);
                return;
            }
            base.HandleCommandEvent(sender, args);
        }

        [LaunchableMethod("Events")]
        public virtual void FireWindowChanged(bool fireEvent)
        {
            // An uninitialized spec raises nothing here, whereas FireWindowClosed fires
            // regardless. Both send an empty value dictionary to a target that buildTarget makes
            // from the command name.
            if (IsInitialized)
            {
                Dictionary<string, object> values = new Dictionary<string, object>();

                string target = buildTarget("WindowChanged", this.CurrentContext);
                CommandEventArgs args = new CommandEventArgs
                    ("WindowChanged", target, this.CurrentContext, values);
                FireEvent(args, fireEvent);
            }
        }

        [LaunchableMethod("Events")]
        public virtual void FireWindowClosed(bool fireEvent)
        {
            Dictionary<string, object> values = new Dictionary<string, object>();

            string target = buildTarget("WindowClosed", this.CurrentContext);
            CommandEventArgs args = new CommandEventArgs
                ("WindowClosed", target, this.CurrentContext, values);
            FireEvent(args, fireEvent);
        }

        /// <summary>
        /// When a proxy exists, it is told to UpdateValues before the base builds the state
        /// applier; without a proxy, only the base runs.
        /// </summary>
        public override IStateApplierContainer CreateStateApplier(
            ICommContext context, bool recurse, bool includeEmpty)
        {
            if (ControlProxy != null)
            {
                ControlProxy.UpdateValues();
            }
            return base.CreateStateApplier(context, recurse, includeEmpty);
        }
    }
}
