/*
 * Holds the settings for a tab strip as state properties: display style, tab position, simple or
 * styled drawing, direction, closers and multiline layout. When UsePreferenceStyle is on, which is
 * the default, the application's Preferences object drives two of them. During spec set-up the
 * 'Use Simple Tabs' preference overwrites UseSimple. On each reset, when that preference is false,
 * the 'Tab Type' preference text is applied to TabsStyle before the base reset runs.
 */
using System;
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using System.ComponentModel;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class TabsViewSpec : NodeViewSpec, ITabsViewSpec
    {
        protected bool m_showTabsAtBottom;
        [StateProperty(FieldTypes.Text)]
        [Category("TabsViewSpec")]
        [Description("If true, show tabs at bottom.")]
        public TabDisplayStyles TabsStyle
        {
            get { return m_tabsStyle; }
            set { m_tabsStyle = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description("If true, show tabs at bottom.")]
        public bool ShowTabsAtBottom
        {
            get { return m_showTabsAtBottom; }
            set { m_showTabsAtBottom = value; }
        }

        /// <summary>
        /// Starts true, so preference-driven styling applies unless it is switched off.
        /// </summary>
        protected bool m_usePreferenceStyle = true;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description("If true, use simple, default OS tab control.")]
        public bool UseSimple
        {
            get { return m_useSimple; }
            set { m_useSimple = value; }
        }

        protected bool m_isRIghtToLeft;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description("If true, show from right to left.")]
        public bool IsRightToLeft
        {
            get { return m_isRIghtToLeft; }
            set { m_isRIghtToLeft = value; }
        }

        protected bool m_showTabCloser;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description("If true, show from right to left.")]
        public bool ShowTabCloser
        {
            get { return m_showTabCloser; }
            set { m_showTabCloser = value; }
        }

        /// <summary>
        /// Starts true, but initializeSpec replaces it with the preference value whenever
        /// UsePreferenceStyle is set.
        /// </summary>
        protected bool m_useSimple = true;

        protected TabDisplayStyles m_tabsStyle;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description(".")]
        public bool UsePreferenceStyle
        {
            get { return m_usePreferenceStyle; }
            set { m_usePreferenceStyle = value; }
        }

        protected bool m_isMultiline;

        [StateProperty(FieldTypes.Boolean)]
        [Category("TabsViewSpec")]
        [Description(".")]
        public bool IsMultiline
        {
            get { return m_isMultiline; }
            set 
            {
                m_isMultiline = value; 
            }
        }

        public TabsViewSpec()
        {
            m_type = ControlTypes.Tabs;
            // Angled stays the style until a reset applies the 'Tab Type' preference.
            m_tabsStyle = TabDisplayStyles.Angled;
        }

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);

            // Get simple tabs preference
            var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
            if (m_usePreferenceStyle)
            {
                // Runs after base.initializeSpec, so the preference value is the one left in
                // UseSimple.
                UseSimple = prefs.GetPreferenceAsBool("Advanced/Layout", "Use Simple Tabs", context);
            }
        }

        protected override void reset(ICommContext context)
        {
            if (m_usePreferenceStyle)
            {
                // Get simple tabs preference
                var prefs = (IPreferencesComm)context.CurrentApplication["Preferences"];
                if (!prefs.GetPreferenceAsBool("Advanced/Layout", "Use Simple Tabs", context))
                {
                    // The preference arrives as a string and goes through SetProperty rather than
                    // the typed setter, so turning the text into a TabDisplayStyles value is left
                    // to SetProperty. Example: with 'Use Simple Tabs' false the 'Tab Type' text is
                    // applied; with it true, TabsStyle keeps its current value.
                    SetProperty("TabsStyle", prefs.GetPreferenceAsString("Advanced/Layout", "Tab Type", context));
                }
            }
            // The base reset runs after the style is set, so it sees the preference-driven style.
            base.reset(context);
        }
    }
}
