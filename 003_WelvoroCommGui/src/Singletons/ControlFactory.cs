/*
 * Maps view specs and data atoms to Windows Forms pieces. GetNewControl picks a proxy from a
 * spec's control type and target and ties the spec to it. GetView picks the editing view spec for
 * an atom from its runtime type. Both build a new object on every call and give null for anything
 * they do not handle, so a caller can fall through to other factories.
 */
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.WinProxy;

namespace Welvoro.Comm.Gui.Singletons
{
    /// <summary>
    /// The built-in factory that GuiSpecManager asks first: it gives each control type of this
    /// assembly its Windows Forms proxy. Types it does not know (no control, the graphics views,
    /// plugin panels) give null, so the factories of the plugins can answer.
    /// </summary>
    public class ControlFactory : IControlFactory
    {
        /// <summary>
        /// Resolves the target from the spec, builds a proxy through the type-and-target overload,
        /// then links the spec to that proxy; a null spec throws at the SpecSystem read.
        /// </summary>
        public IControlProxy GetNewControl(IViewSpec spec)
        {
            // A spec without a spec system is built for Windows Forms.
            ControlTargets target = ControlTargets.WindowsForms;
            // The spec system's target overrides the Windows Forms default, so a spec of any other
            // target gets null below.
            if (spec.SpecSystem != null)
                target = spec.SpecSystem.ControlTarget;

            IControlProxy control = GetNewControl(spec.ControlType, target);
            // ViewSpec is set only on a proxy that was built; a null result goes back to the
            // caller unchanged.
            if (control != null)
                control.ViewSpec = spec;
            return control;
        }

        /// <summary>
        /// One switch from control type to a newly built proxy, so each call returns a fresh
        /// instance.
        /// </summary>
        public IControlProxy GetNewControl(ControlTypes controlType, ControlTargets target)
        {
            // Every target other than Windows Forms gives null before the control type is even
            // looked at.
            if (target != ControlTargets.WindowsForms)
                return null;

            switch (controlType)
            {
                case ControlTypes.EditorGroup: return new EditorGroupWinProxy();
                case ControlTypes.EditorContainer: return new EditorContainerWinProxy();
                case ControlTypes.TreeView: return new TreeViewWinProxy();
                case ControlTypes.TreeItem: return new TreeItemWinProxy();
                case ControlTypes.MultiColumnTreeView: return new MultiColumnTreeViewWinProxy();
                // All three float editor types get the same proxy type.
                case ControlTypes.FloatEditor:
                case ControlTypes.FloatPair:
                case ControlTypes.FloatTriplet: return new FloatWinProxy();
                case ControlTypes.FileEditor: return new FileWinProxy();
                case ControlTypes.ImageEditor: return new ImageWinProxy();
                case ControlTypes.IntEditor: return new IntegerWinProxy();
                // A link is edited with the same string proxy as plain text.
                case ControlTypes.StringEditor:
                case ControlTypes.CommLink: return new StringWinProxy();
                case ControlTypes.BooleanEditor: return new BooleanWinProxy();
                case ControlTypes.ChoiceEditor: return new ChoiceWinProxy();
                case ControlTypes.Group: return new GroupWinProxy();
                case ControlTypes.Panel: return new PanelWinProxy();
                case ControlTypes.Toolbar: return new ToolBarWinProxy();
                case ControlTypes.Flowlayout: return new FlowLayoutWinProxy();
                case ControlTypes.VerticalLayout: return new VerticalLayoutWinProxy();
                case ControlTypes.HorizontalLayout: return new HorizontalLayoutWinProxy();
                case ControlTypes.GridLayout: return new GridLayoutWinProxy();
                case ControlTypes.DynamicGridLayout: return new DynamicGridLayoutWinProxy();
                case ControlTypes.CommGridLayout: return new CommGridLayoutWinProxy();
                case ControlTypes.Label: return new LabelWinProxy();
                case ControlTypes.Button: return new ButtonWinProxy();
                case ControlTypes.Menu: return new MenuWinProxy();
                case ControlTypes.MenuStrip: return new MenuStripWinProxy();
                case ControlTypes.ContextMenu: return new ContextMenuWinProxy();
                case ControlTypes.MenuItem: return new MenuItemWinProxy();
                case ControlTypes.FileDialog: return new FileDialogWinProxy();
                case ControlTypes.DebugView: return new DebugDialogWinProxy();
                case ControlTypes.ContainerBrowser: return new ContainerBrowserWinProxy();
                case ControlTypes.ColorPicker: return new ColorPickerWinProxy();
                case ControlTypes.Path: return new PathWinProxy();
                case ControlTypes.PreferenceDialog: return new PreferenceDialogWinProxy();
                case ControlTypes.PreferenceGroup: return new PreferenceGroupWinProxy();
                case ControlTypes.Form: return new FormWinProxy();
                case ControlTypes.MainForm: return new ApplicationWinProxy();
                case ControlTypes.MainMultiDocument: return new MainMultiDocumentWinProxy();
                case ControlTypes.Tabs: return new TabsWinProxy();
                case ControlTypes.Tab: return new TabWinProxy();
                case ControlTypes.Search: return new SearchWinProxy();
                case ControlTypes.Table: return new TableWinProxy();
                case ControlTypes.Column: return new ColumnWinProxy();
                case ControlTypes.Filter: return new FilterWinProxy();
                case ControlTypes.StatusStrip: return new StatusStripWinProxy();
                case ControlTypes.ProgressBar: return new ProgressBarWinProxy();
                case ControlTypes.DockableDocument: return new DockableDocumentWinProxy();
                case ControlTypes.DockableContainer: return new DockableContainerWinProxy();
                case ControlTypes.DockableEditor: return new DockableEditorProxy();
                case ControlTypes.DockableStandardForm: return new DockableStandardFormWinProxy();
                case ControlTypes.Splitter: return new SplitterWinProxy();
                case ControlTypes.RadioButton: return new RadioButtonWinProxy();
                case ControlTypes.PaginationView: return new PaginationPanelWinProxy();
                case ControlTypes.GroupSelector: return new GroupSelectorWinProxy();
                case ControlTypes.StandardForm: return new StandardFormWinProxy();
                case ControlTypes.StandardFormPanel: return new StandardPanelWinProxy();
                case ControlTypes.ComboAndButton: return new ComboAndButtonWinProxy();
                case ControlTypes.TextBoxAndButton: return new TextBoxAndButtonWinProxy();
                case ControlTypes.Splash: return new SplashWinProxy();
                case ControlTypes.SpecialForm: return new SpecialFormWinProxy();
                case ControlTypes.ChoicePanel: return new ChoicePanelWinProxy();
                case ControlTypes.Separator: return new SeparatorWinProxy();
                // The ListView type is served by the list box proxy.
                case ControlTypes.ListView: return new ListBoxWinProxy();
                case ControlTypes.DebugTree: return new DebugTreeWinProxy();
                case ControlTypes.DebugPropertySheet: return new DebugPropertySheetWinProxy();
                case ControlTypes.DebugContextPanel: return new DebugContextPanelWinProxy();
                case ControlTypes.DebugSearchPanel: return new DebugSearchPanelWinProxy();
                case ControlTypes.DebugLogPanel: return new DebugLogPanelWinProxy();
                case ControlTypes.DebugEventsPanel: return new DebugEventsPanelWinProxy();
                case ControlTypes.DebugScriptsPanel: return new DebugScriptsPanelWinProxy();
                case ControlTypes.DebugControlsPanel: return new DebugControlsPanelWinProxy();
                case ControlTypes.ChartPanel: return new ChartPanelWinProxy();
                case ControlTypes.LineGroup: return new LineGroupWinProxy();
                case ControlTypes.LibraryReference: return new LibraryReferenceWinProxy();
                case ControlTypes.AboutBox: return new AboutBoxWinProxy();
                // The HTML and web browser types share one proxy type.
                case ControlTypes.HtmlBrowser:
                case ControlTypes.WebBrowser: return new WebBrowserWinProxy();
                case ControlTypes.ToolTip: return new ToolTipWinProxy();
                case ControlTypes.Units: return new UnitsWinProxy();
                case ControlTypes.ValuePanel: return new ValuePanelWinProxy();
                case ControlTypes.HoverForm: return new HoverFormWinProxy();
                case ControlTypes.DynamicPropertyGrid: return new DynamicPropertyGridWinProxy();
                // The fifteen numbered form, panel and user control types all share
                // CustomWinProxy.
                case ControlTypes.Form01:
                case ControlTypes.Form02:
                case ControlTypes.Form03:
                case ControlTypes.Form04:
                case ControlTypes.Form05:
                case ControlTypes.Panel01:
                case ControlTypes.Panel02:
                case ControlTypes.Panel03:
                case ControlTypes.Panel04:
                case ControlTypes.Panel05:
                case ControlTypes.UserControl01:
                case ControlTypes.UserControl02:
                case ControlTypes.UserControl03:
                case ControlTypes.UserControl04:
                case ControlTypes.UserControl05: return new CustomWinProxy();
                // Any control type without a case gives null rather than throwing.
                default: return null;
            }
        }

        /// <summary>
        /// The editing view of an atom: its value kind picks the view (a file or a link before the
        /// plain text it derives from, a list of acceptable values a choice). Other data gives
        /// null, for the plugins' factories.
        /// </summary>
        public IViewSpec GetView(ICommBase data, IViewSpec parent)
        {
            // The tests run in order and the first match wins, so a value that matches several
            // tests takes the earliest one; null data fails every is-test and ends at null.
            if (data is BoolComm) return new BooleanViewSpec();
            if (data is IntegerComm) return new IntegerViewSpec();
            if (data is DoubleComm) return new FloatViewSpec();
            // Triplet is tested before pair, so a value that passes both tests gets the triplet
            // view.
            if (data is TripletComm) return new TripletViewSpec();
            if (data is PairComm) return new FloatPairViewSpec();
            if (data is ColorComm) return new ColorPickerViewSpec();
            // File, link and path come before both string tests, so a value of one of these types
            // that is also a StringComm never reaches the choice or text view.
            if (data is FileComm) return new FileViewSpec();
            if (data is CommLink) return new CommLinkViewSpec();
            if (data is PathComm) return new PathViewSpec();
            // A non-empty AcceptableValues list gives a choice, and an empty one falls through to
            // the plain text view. Example: values {"Low", "High"} give ChoiceViewSpec, while no
            // values give StringViewSpec.
            if (data is StringComm && ((StringComm)data).AcceptableValues.Count > 0) return new ChoiceViewSpec();
            if (data is StringComm) return new StringViewSpec();
            // Any other atom type gives null.
            return null;
        }
    }
}
