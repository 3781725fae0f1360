using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Specs;
using WF = System.Windows.Forms;


namespace Welvoro.CoolSim.Specs {
    /// <summary>A dockable window that hosts the Libraries/Catalogues explorer in
    /// <see cref="LibraryBrowserView"/>.</summary>
    /// The view is re-parented into this spec's host panel when the window activates,
    /// and its data is read through <see cref="LibraryCatalogReader"/>.
    public class LibraryBrowserViewSpec : DockableStandardFormViewSpec {
        private PanelViewSpec m_host;
        private LibraryBrowserView m_view;
        // The library and catalogue currently shown, and the library types to browse in.
        private string m_currentLibraryName = "CoolSim_Library";
        /// <summary>
        /// Default selection. reload falls back to what exists if these names are missing.
        /// </summary>
        private string m_currentTableName = "CRAC_Catalog";
        private string m_allowedTypes;

        private MenuStripViewSpec m_libMenu;

        /// <summary>The library types to browse in, as a semicolon-split list.</summary>
        [StatePropertyAttribute(FieldTypes.Text)]
        [Category("LibraryBrowserViewSpec")]
        [Description(".")]
        public virtual string AllowedTypes {
            get { return m_allowedTypes; }
            set { m_allowedTypes = value; }
        }

        [StatePropertyAttribute(FieldTypes.Text)]
        [Category("LibraryBrowserViewSpec")]
        [Description(".")]
        public virtual string CurrentLibraryName {
            get { return m_currentLibraryName; }
            set { m_currentLibraryName = value; }
        }

        [StatePropertyAttribute(FieldTypes.Text)]
        [Category("LibraryBrowserViewSpec")]
        [Description(".")]
        public virtual string CurrentTableName {
            get { return m_currentTableName; }
            set { m_currentTableName = value; }
        }

        /// <summary>The browser view this spec hosts, once the window is active.</summary>
        public LibraryBrowserView View {
            get { return m_view; }
        }

        /// <summary>
        /// Tool box window that disables all other windows while it is open.
        /// </summary>
        public LibraryBrowserViewSpec() {
            FormType = StandardFormType.NoIcon;
            FormLayout = StandardFormLayout.Manual;
            FormButtonType = StandardFormButtonType.CloseOnly;
            this.Dock = AlignmentTypes.DockFill;
            Label = "Library Browser";
            m_dontCheckTriggers = false;
        }

        /// <summary>Opens the window: builds and initializes the control if needed, resets
        /// and lays it out, activates it and lays it out again.</summary>
        /// <param name="context">The current comm context.</param>
        public void Open(ICommContext context) {
            // The spec is initialized, updated, built and its control created only once. Later
            // opens reuse the control.
            if (ControlProxy == null) {
                this.InitializeSpec(context, true);
                UpdateSpec(context, true);
                Rebuild(context, true);
                InitializeControl(context, true);
            }
            Reset(context, true);
            RefreshValues(context, true);
            PerformLayout(context, true);
            // Layout runs again after Activate because activation re-parents the view into the
            // host panel.
            Activate(context, false);
            PerformLayout(context, true);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args) {
            // Docking requests from this window are dropped on purpose, not passed to the base.
            if (args.CommandName == "DockDocument" && sender is LibraryBrowserViewSpec) {
                // Docking this window is not passed on.
            } else if (args.CommandName == "LibrarySelected" && sender is LibraryActionDialogViewSpec
                && ((NodeViewSpec)sender).BuddyId == GUID) {
                // Show the library picked in the buddy dialog.
                CurrentLibraryName = (string)args.Data["LibraryName"];
                // Takes the library name from the dialog's "LibraryName" entry. If that library is
                // missing, reload falls back.
                reload(args.Context);
            } else {
                base.HandleCommandEvent(sender, args);
            }
        }

        protected override bool activate(ICommContext context) {
            // The host control may have been rebuilt, so the view is re-parented into it
            // on each activation.
            base.activate(context);
            RefreshValues(context, true);
            // attachView needs the host control, which exists only after base activation and
            // refresh.
            attachView();
            reload(context);
            // The parent is laid out again so the newly attached view gets sized.
            if (Parent != null) {
                ((IViewSpec)Parent).PerformLayout(context, true);
            }
            return true;
        }

        protected override void refreshValues(ICommContext context) {
            // The options menu is only shown in admin mode.
            m_libMenu.Visible = context.CurrentApplication.IsRunningInAdminMode(context);
            base.refreshValues(context);
        }

        protected override void buildSpec(ICommContext context) {
            base.buildSpec(context);
            // The menu is added before the host, so its Dock order puts it above the fill panel.
            initializeLibraryDumpMenu(context);
            // host
            m_host = new PanelViewSpec();
            m_host.Name = "LibraryBrowserHost";
            m_host.Dock = AlignmentTypes.DockFill;
            Add(m_host);
        }

        private void attachView() {
            // Returns quietly when the host panel has no Windows Forms control yet.
            var host = m_host?.ControlProxy?.RawControl as Control;
            if (host == null) {
                return;
            }
            // The view is rebuilt if it was disposed with an old host. Handlers are attached only
            // to a new view, so they are never attached twice.
            if (m_view == null || m_view.IsDisposed) {
                m_view = new LibraryBrowserView { Dock = DockStyle.Fill };
                m_view.LibraryPicked += view_LibraryPicked;
                m_view.CatalogPicked += view_CatalogPicked;
                m_view.DragBegun += view_DragBegun;
                m_view.DragFinished += view_DragFinished;
                // The view only reports a remove request; this spec confirms and removes.
                m_view.RemoveRequested += view_RemoveRequested;
            }
            // Added only when not already a child, so repeated activations do not add it again.
            if (!ReferenceEquals(m_view.Parent, host)) {
                host.Controls.Add(m_view);
            }
            // Fill the host panel and bring it to front.
            host.Dock = DockStyle.Fill;
            host.BringToFront();
        }

        /// <summary>Reads the libraries and catalogues from the connection, settles the
        /// current selection and shows it in the view.</summary>
        private void reload(ICommContext context) {
            // Before the first activation there is no view, so nothing is read.
            if (m_view == null || m_view.IsDisposed) {
                return;
            }
            // If the named library does not exist, fall back to the first one that exists,
            // and its first catalogue.
            List<string> libraries = LibraryCatalogReader.Libraries(context);
            // Names are matched ignoring case. With no libraries at all, library becomes null and
            // the catalogue lookup gets null.
            string library = libraries.FirstOrDefault(l
                => string.Equals(l, CurrentLibraryName, StringComparison.OrdinalIgnoreCase))
                ?? libraries.FirstOrDefault();
            var catalogs = LibraryCatalogReader.Catalogs(library, context);
            string catalog = catalogs.FirstOrDefault(c
                => string.Equals(c, CurrentTableName, StringComparison.OrdinalIgnoreCase))
                // Fall back to a catalogue with the same friendly name before anything else.
                ?? catalogs.FirstOrDefault(c
                    => LibraryList.FriendlyCatalog(c) == LibraryList.FriendlyCatalog(CurrentTableName))
                ?? catalogs.FirstOrDefault();
            // The stored names are replaced by what was actually found, so they always name a
            // shown library and catalogue (or are null).
            CurrentLibraryName = library;
            CurrentTableName = catalog;
            // Index 0 is the default library, so it can never be removed. A library not in the
            // list (-1) cannot be removed either.
            m_view.Removable = libraries.IndexOf(library) > 0; // the default never goes
            m_view.ShowCatalog(libraries, library, catalogs,
                LibraryCatalogReader.Read(library, catalog, context));
            // Runs after the names are settled, so exports target what is shown.
            updateExportCommands(context);
        }

        /// <summary>Points the export commands at the shown library and catalogue
        /// (admin mode only).</summary>
        private void updateExportCommands(ICommContext context) {
            if (!context.CurrentApplication.IsRunningInAdminMode(context)) {
                return;
            }
            // Commands of another type, or missing ones, are skipped by the "as" cast.
            var exportLibrary = ((IContainerComm)context.CurrentApplication)
                ["Commands.0.AdvancedCommands.CmdExpCurLib"] as ExportLibraryCommand;
            if (exportLibrary != null) {
                exportLibrary.LibraryName = CurrentLibraryName;
            }
            foreach (string name in new[] { "CmdExpCurCat", "CmdExpCurCatRaw" }) {
                var exportCatalog = ((IContainerComm)context.CurrentApplication)
                    ["Commands.0.AdvancedCommands." + name] as ExportCatalogCommand;
                if (exportCatalog != null) {
                    exportCatalog.LibraryName = CurrentLibraryName;
                    exportCatalog.CatalogName = CurrentTableName;
                }
            }
        }

        private void view_LibraryPicked(string library) {
            CurrentLibraryName = library;
            reload(SpecSystem.CurrentContext);
        }

        private void view_CatalogPicked(string catalog) {
            CurrentTableName = catalog;
            reload(SpecSystem.CurrentContext);
        }

        // Drags started in the view are passed on as the spec's own drag events.
        private void view_DragBegun(Point screen) {
            if (ControlProxy != null) {
                FireDragStarted(screen, true);
            }
        }

        private void view_DragFinished() {
            if (ControlProxy != null) {
                FireDragEnded(true);
            }
        }

        /// <summary>The window owns the confirmation and the effect; the view reports.</summary>
        private void view_RemoveRequested(LibraryPart part) {
            ICommContext context = SpecSystem.CurrentContext;
            ILibraryComm library = context.CurrentMainApplication.GetLibrary(CurrentLibraryName);
            string table = CurrentTableName;
            // Nothing is removed without a library, a table and an entry GUID.
            if (library == null || string.IsNullOrEmpty(table) || string.IsNullOrEmpty(part.Guid)) {
                return;
            }
            string what = m_view.Listing.Title(part);
            string place = LibraryEntry.Place(library.Name, table,
                context.CurrentMainApplication.GetLibraries().Count <= 2);
            if (Comm.Gui.UtilityControls.DaylightMessageBox.Show(
                    "Remove “" + what + "” from " + place + "?\nModels that use it keep their copy.",
                    "Remove from Library", MessageBoxButtons.YesNo,
                    MessageBoxIcon.Exclamation, MessageBoxDefaultButton.Button2) != DialogResult.Yes) {
                return;
            }
            // Delete and publish come before reload so the view drops the entry. The count
            // afterwards shows whether the delete really took effect.
            library.DeleteGuidFromLibrary(table, part.Guid, context);
            library.Publish(context);
            reload(context);
            // If a row with the GUID is still in the table, the removal failed and the user is
            // told.
            if (new SqlConnect().GetCommCountWhere(library, LibraryEntry.GuidWhere(part.Guid),
                    table, context) > 0) {
                Comm.Gui.UtilityControls.DaylightMessageBox.Show(
                    "Couldn't remove “" + what + "” from " + place + ".\n"
                    + "The library kept it. The Messages panel has the details.",
                    "Remove from Library", MessageBoxButtons.OK, MessageBoxIcon.Hand);
            }
        }

        /// <summary>
        /// Builds the admin-only Options menu with export items that run the export commands.
        /// </summary>
        protected virtual void initializeLibraryDumpMenu(ICommContext context) {

            // Options Menu
            m_libMenu = new MenuStripViewSpec();
            m_libMenu.Dock = AlignmentTypes.DockTop;
            m_libMenu.TopMargin = 2;
            m_libMenu.TopPadding = 2;
            m_libMenu.LeftMargin = 2;
            m_libMenu.LeftPadding = 2;
            m_libMenu.Name = "Options";
            m_libMenu.Label = "Options";
            m_libMenu.Visible = context.CurrentApplication.IsRunningInAdminMode(context);
            // refreshValues shows or hides the menu as admin mode is switched.
            m_libMenu.PipeVisible = true;
            Add(m_libMenu);

            //Export File Menu
            MenuItemViewSpec exportFileMenu = new MenuItemViewSpec();
            exportFileMenu.Name = "ExportFileMenu";
            exportFileMenu.Label = "Export";
            m_libMenu.Add(exportFileMenu);

            //Export File
            MenuItemViewSpec exportItem = new MenuItemViewSpec();
            exportItem.Name = "ExportCurrentLibrary";
            exportItem.Label = Tr("Export Current Library", context);
            // Starts disabled. Nothing shown here enables it later.
            exportItem.Enabled = false;
            exportFileMenu.Add(exportItem);
            // Run the export command when the item is triggered
            Comm.Gui.Actions.ActionRunCommand checkActCmd = new Comm.Gui.Actions.ActionRunCommand();
            checkActCmd.TargetPaths = "$(CurrentApplication)/Commands/[0]/AdvancedCommands/CmdExpCurLib";
            // Each menu item runs its command's PostActivate. updateExportCommands sets the
            // library and catalogue names on those commands first.
            checkActCmd.CommandKey = "PostActivate";
            List<ICommandBase> exportItemCmds = new List<ICommandBase>();
            exportItemCmds.Add(checkActCmd);
            exportItem.AddCheckedTrigger(exportItemCmds);

            MenuItemViewSpec exportCatItem = new MenuItemViewSpec();
            exportCatItem.Name = "ExportCurrentCatalog";
            exportCatItem.Label = Tr("Export Current Catalog", context);
            exportFileMenu.Add(exportCatItem);
            // Run the export command when the item is triggered
            checkActCmd = new Comm.Gui.Actions.ActionRunCommand();
            checkActCmd.TargetPaths = "$(CurrentApplication)/Commands/[0]/AdvancedCommands/CmdExpCurCat";
            checkActCmd.CommandKey = "PostActivate";
            List<ICommandBase> exportCatItemCmds = new List<ICommandBase>();
            exportCatItemCmds.Add(checkActCmd);
            exportCatItem.AddCheckedTrigger(exportCatItemCmds);

            MenuItemViewSpec exportCatRawItem = new MenuItemViewSpec();
            exportCatRawItem.Name = "ExportCurrentCatalogRaw";
            exportCatRawItem.Label = Tr("Export Current Catalog Unformatted", context);
            exportFileMenu.Add(exportCatRawItem);
            // Run the export command when the item is triggered
            checkActCmd = new Comm.Gui.Actions.ActionRunCommand();
            checkActCmd.TargetPaths = "$(CurrentApplication)/Commands/[0]/AdvancedCommands/CmdExpCurCatRaw";
            checkActCmd.CommandKey = "PostActivate";
            List<ICommandBase> exportCatRawItemCmds = new List<ICommandBase>();
            exportCatRawItemCmds.Add(checkActCmd);
            exportCatRawItem.AddCheckedTrigger(exportCatRawItemCmds);

        }
    }
}
