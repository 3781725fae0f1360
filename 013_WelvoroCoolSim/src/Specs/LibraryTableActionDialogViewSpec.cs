/*
 * A modal Cancel/OK dialog for catalog actions on one library: add, rename, import a definition,
 * export a definition and export data. buildSpec fills a group selector whose child order fixes
 * the action index. On OK, HandleCommandEvent switches on the selected index and works on the
 * library named by CurrentLibraryName and the catalog named by CurrentCatalogName, so both must be
 * set before the dialog is opened. CanRemoveCurrentCatalog gates the rename panel and the removal
 * label, both in buildSpec and on every RefreshValues. A failed check opens a top-most message
 * dialog and leaves this dialog visible so the user can correct the input.
 */
using System;
using Welvoro.Comm.Containers;
using System.Collections.Generic;
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.CoolSim.Commands;

namespace Welvoro.CoolSim.Specs
{
    public class LibraryTableActionDialogViewSpec : StandardFormViewSpec
    {
        /// <summary>
        /// Fixed at 350 by 200 and modal. Visible starts false, so the dialog stays hidden until it
        /// is opened.
        /// </summary>
        public LibraryTableActionDialogViewSpec()
            : base()
        {
            FormButtonType = StandardFormButtonType.CancelOk;
            FormSizeType = StandardFormSizeType.SmallSmall;
            Width = 350;
            Height = 200;
            IsModal = true;
            Visible = false;
        }

        /// <summary>
        /// Selector whose child indices match the switch cases: 0 add, 1 rename, 2 import
        /// definition, 3 export definition, 4 export data.
        /// </summary>
        private GroupSelectorViewSpec m_choices;
        private string m_currentLibraryName;
        private string m_currentCatalogName;
        /// <summary>
        /// Label whose text RefreshValues rebuilds from the current catalog and library names.
        /// </summary>
        private LabelViewSpec m_removeCur;
        /// <summary>
        /// Holds the rename panel so that RefreshValues can enable or disable it.
        /// </summary>
        private PanelViewSpec m_renameCur;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("LibraryTableActionDialogViewSpec")]
        [Description(".")]
        public virtual string CurrentLibraryName
        {
            get { return m_currentLibraryName; }
            set { m_currentLibraryName = value; }
        }

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Text)]
        [Category("LibraryTableActionDialogViewSpec")]
        [Description(".")]
        public virtual string CurrentCatalogName
        {
            get { return m_currentCatalogName; }
            set { m_currentCatalogName = value; }
        }
        
        /// <summary>
        /// Defaults to true, so rename and removal start enabled unless the caller turns them off.
        /// </summary>
        private bool m_canRemoveCatalog = true;

        [StateProperty(Welvoro.Comm.Base.FieldTypes.Boolean)]
        [Category("LibraryTableActionDialogViewSpec")]
        [Description(".")]
        public virtual bool CanRemoveCurrentCatalog
        {
            get { return m_canRemoveCatalog; }
            set { m_canRemoveCatalog = value; }
        }

        #region overrides

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Only an OK result raised by this dialog itself starts an action. Cancel, and events
            // from other senders, go on to the checks below and finally to the base handler.
            if (args.CommandName == "DialogClosingResults"
                    && sender == this
                    && ((string)args.Data["DialogResults"]) == "OK")
            {
                ILibraryComm cLibrary = args.Context.CurrentMainApplication.GetLibrary(CurrentLibraryName);                                                                  
                
                // An unknown library stops here with no action and no message.
                if (cLibrary == null) return;                
                // cSpec is the selected choice; valueSpecs holds its value children.
                IViewSpec cSpec = (IViewSpec)m_choices[m_choices.SelectedIndex];
                List<IValueSpec> valueSpecs = cSpec.GetCommChildren<IValueSpec>();
                switch (m_choices.SelectedIndex)
                {
                    case 0:
                        // The CatalogName value is looked up only when the selected choice has
                        // value children.
                        IValue catalogValue = (valueSpecs.Count > 0)
                                        ? ((IValueSpec)cSpec["CatalogName"]).GetValueProxy(args.Context)
                                        : null; ;
                        // The name is upper-cased and written back before it is checked. For
                        // example, "my cat" becomes "MY CAT" and then fails the space test.
                        catalogValue.StringValue = catalogValue.StringValue.ToUpper();
                        if (catalogValue.StringValue.Contains(" "))
                        {
                            ApplicationViewSpec appSpecWarn = (ApplicationViewSpec)((CoolSimApplication)args.Context.CurrentApplication).AppSpec;
                            IStandardFormView dialogWarn = GuiSpecManager.Instance.GetNewMessageDialog(
                            "Catalog names can't contain spaces.\nChoose a name without spaces.",
                            "Catalog Warning", StandardFormType.NoIcon, StandardFormSizeType.Small, StandardFormPositionType.ScreenCentered, "");
                            dialogWarn.FormButtonType = StandardFormButtonType.OKOnly;
                            dialogWarn.IsTopMost = true;
                            appSpecWarn.OpenDialog(dialogWarn, args.Context);
                            // Making the dialog visible again keeps it open after the warning, and
                            // the return skips any change to the library.
                            this.Visible = true;

                            return;
                        }
                        // An empty name does nothing and shows no warning.
                        if (   (catalogValue != null) 
                            && (!string.IsNullOrEmpty(catalogValue.StringValue)))
                        {
                            // Duplicates are checked against GetTableNamesList, which is compared
                            // exactly; the upper-casing above makes the name's case consistent.
                            String catalogName = catalogValue.StringValue;
                            // Get a list of open catalogs
                            List<string> catalogNames = cLibrary.GetTableNamesList(args.Context);

                            // Verify that an open catalog doesn't already have this name.
                            if (!catalogNames.Contains(catalogName))
                            {
                                cLibrary.AddTable(catalogName, args.Context); // brand new, empty table
                                // Publish runs only when a table was actually added.
                                cLibrary.Publish(args.Context);
                            }
                            else    // If it has the name of an open catalog, warn.
                            {
                                ApplicationViewSpec appSpecWarn = (ApplicationViewSpec)((CoolSimApplication)args.Context.CurrentApplication).AppSpec;
                                IStandardFormView dialogWarn = GuiSpecManager.Instance.GetNewMessageDialog(
                                "A catalog with this name already exists.\nChoose a different name.",
                                "Catalog Warning", StandardFormType.NoIcon, StandardFormSizeType.Small, StandardFormPositionType.ScreenCentered, "");
                                dialogWarn.FormButtonType = StandardFormButtonType.OKOnly;
                                dialogWarn.IsTopMost = true;
                                appSpecWarn.OpenDialog(dialogWarn, args.Context);
                                this.Visible = true;
                            }
                        }
                        break;
                    case 1:
                        PanelViewSpec panA = (PanelViewSpec)m_choices[1];
                        // The new name is read from the "CatalogRename" box inside the panel named
                        // "RenameCatalogPanel".
                        StringViewSpec tbA = (StringViewSpec)(((PanelViewSpec)m_choices["RenameCatalogPanel"])["CatalogRename"]);

                        String nowName = tbA.ProxyStringValue;
                        // Upper-cased like new names. Example: "pumps" becomes "PUMPS".
                        nowName = nowName.ToUpper();

                        // Unlike adding, an empty name is also rejected here, with the same "no
                        // spaces" message.
                        if ((nowName.Contains(" "))
                          || (nowName == ""))
                        {
                            ApplicationViewSpec appSpecWarn = (ApplicationViewSpec)((CoolSimApplication)args.Context.CurrentApplication).AppSpec;
                            IStandardFormView dialogWarn = GuiSpecManager.Instance.GetNewMessageDialog(
                            "Catalog names can't contain spaces.\nChoose a name without spaces.",
                            "Catalog Warning", StandardFormType.NoIcon, StandardFormSizeType.Small, StandardFormPositionType.ScreenCentered, "");
                            dialogWarn.FormButtonType = StandardFormButtonType.OKOnly;
                            dialogWarn.IsTopMost = true;
                            appSpecWarn.OpenDialog(dialogWarn, args.Context);
                            this.Visible = true;

                            return;
                        }

                        // The current catalog must still resolve before it can be renamed;
                        // otherwise a "not found" warning is shown and nothing changes.
                        if (cLibrary.GetTable(CurrentCatalogName, args.Context) == null)
                        {
                            ApplicationViewSpec appSpecWarn = (ApplicationViewSpec)((CoolSimApplication)args.Context.CurrentApplication).AppSpec;
                            IStandardFormView dialogWarn = GuiSpecManager.Instance.GetNewMessageDialog(
                            "That catalog wasn't found.",
                            "Catalog Warning", StandardFormType.NoIcon, StandardFormSizeType.Small, StandardFormPositionType.ScreenCentered, "");
                            dialogWarn.FormButtonType = StandardFormButtonType.OKOnly;
                            dialogWarn.IsTopMost = true;
                            appSpecWarn.OpenDialog(dialogWarn, args.Context);
                            this.Visible = true;
                            return;
                        }

                        // ApplyReserved receives the upper-cased new name and the current table,
                        // and the library is published afterwards.
                        cLibrary.ApplyReserved(nowName, cLibrary.GetTable(CurrentCatalogName, args.Context));
                        
                        cLibrary.Publish(args.Context);                        

                        break;
                    case 2:
                        String importDefFileName = null;
                        FileViewSpec importDefSpec = (FileViewSpec)m_choices["ImportCatalogDef"];
                        // The file path is taken only when the first child is a FileComm;
                        // otherwise importDefFileName stays null and is passed as it is.
                        if (importDefSpec[0] is FileComm)
                        {
                            importDefFileName = ((FileComm)importDefSpec[0]).DisplayValue;
                        }

                        // The definition file is loaded into the library itself, then the library
                        // is published.
                        cLibrary.LoadComm(importDefFileName);
                        cLibrary.Publish(args.Context);                        
                        break;
                    case 3:
                        String exportDefFileName = null;
                        FileViewSpec exportDefSpec = (FileViewSpec)m_choices["ExportCatalogDef"];
                        // The path follows the same FileComm rule as import; otherwise null goes
                        // to SaveComm.
                        if (exportDefSpec[0] is FileComm)
                        {
                            exportDefFileName = ((FileComm)exportDefSpec[0]).DisplayValue;
                        }

                        // Only the current catalog's definition is saved. No Publish follows,
                        // since the library is not changed.
                        cLibrary.GetTable(CurrentCatalogName, args.Context).SaveComm(exportDefFileName);
                        break;
                    case 4:
                        FileViewSpec exportDataSpec = (FileViewSpec)m_choices["ExportCatalogData"];
                        // Unlike the two definition choices, the data path is read through
                        // GetDataValue rather than from the first child.
                        string exportDataFileName = exportDataSpec.GetDataValue(args.Context);
                        // A one-off ExportCatalogCommand runs with this dialog as its sender and
                        // the same event args, exporting CurrentCatalogName to the chosen file.
                        ExportCatalogCommand fCommand = new ExportCatalogCommand();
                        fCommand.Name = "TempCmdExpCurCat";
                        fCommand.Filename = exportDataFileName;
                        fCommand.CatalogName = CurrentCatalogName;
                        fCommand.Run(this, args);
                        break;
                    case 6:
                        // Index 6 only publishes the library.
                        cLibrary.Publish(args.Context);
                        break;
                }                
            }
            else if (   (args.CommandName == "ValueChanged") 
                     && (sender is TextBoxAndButtonViewSpec)
                     && (((TextBoxAndButtonViewSpec)sender).DataPath == GUID))
            {
            }
            else if (   (args.CommandName == "Checked")
                     && (sender is TextBoxAndButtonViewSpec)
                     && (((TextBoxAndButtonViewSpec)sender).DataPath == GUID))
            {
            }
            else
            {
                // Every other event reaches the base handler. ValueChanged and Checked events from
                // a TextBoxAndButtonViewSpec whose DataPath equals GUID are taken by the empty
                // branches above and never get here.
                base.HandleCommandEvent(sender, args);
            }
        }

        public override void Activate(ICommContext context, bool recurse)
        {
            // Rebuild, InitializeControl and Reset run only while ControlProxy is null, which is
            // the first activation; later activations skip straight to refreshing.
            if (this.ControlProxy == null)
            {
                this.Rebuild(context, true);
                this.InitializeControl(context, true);
                this.Reset(context, true);
            }
            // Values are refreshed before layout, so the enabled state and the removal text are
            // current when the controls are arranged.
            RefreshValues(context, true);
            this.PerformLayout(context, true);
            base.Activate(context, recurse);
        }

        public override void RefreshValues(ICommContext context, bool recurse)
        {
            // This relies on buildSpec having already set m_renameCur and m_removeCur.
            if (CanRemoveCurrentCatalog == false)
            {
                m_renameCur.Enabled = false;
                m_removeCur.Enabled = false;
                m_renameCur.IsAvailable = false;
                m_removeCur.IsAvailable = false;
            }
            else
            {
                m_renameCur.Enabled = true;
                m_removeCur.Enabled = true;
                m_renameCur.IsAvailable = true;
                m_removeCur.IsAvailable = true;
            }
            // Example: catalog "PUMPS" in library "Main" gives "Remove PUMPS from Main.".
            m_removeCur.Label = "Remove " + CurrentCatalogName + " from " + CurrentLibraryName + ".";
            base.RefreshValues(context, recurse);
        }
        #endregion

        protected override void buildSpec(ICommContext context)
        {
            // Existing child view specs are cleared first, so a rebuild does not add a second set.
            this.Clear<IViewSpec>();

            // The order of the Add calls below sets the indices that HandleCommandEvent switches
            // on.
            m_choices = new GroupSelectorViewSpec();
            m_choices.Name = "Add Catalog";
            m_choices.DataPath = GUID;
            m_choices.LabelColumnSize = 180f;
            this.Add(m_choices);

            PanelViewSpec addPanel = new PanelViewSpec();
            addPanel.Name = "AddCatalogPanel";
            addPanel.Label = "New Catalog:";
            addPanel.Height = 50;
            m_choices.Add(addPanel);

            StringViewSpec addTextBox = new StringViewSpec();
            addTextBox.Name = "CatalogName";
            addTextBox.Label = "Catalog Name:";
            addPanel.Add(addTextBox);

            PanelViewSpec amPanel = new PanelViewSpec();
            amPanel.Name = "RenameCatalogPanel";
            amPanel.Label = "Rename Catalog:";
            amPanel.Height = 50;
            m_choices.Add(amPanel);
            m_renameCur = amPanel;

            StringViewSpec amTextBox = new StringViewSpec();
            amTextBox.Name = "CatalogRename";
            amTextBox.Label = "Rename Catalog:";
            // The box takes CanRemoveCurrentCatalog only when the spec is built. RefreshValues
            // later toggles the panel, not this box.
            amTextBox.Enabled = CanRemoveCurrentCatalog;
            amTextBox.IsAvailable = CanRemoveCurrentCatalog;
            amPanel.Add(amTextBox);

            FileViewSpec importCatalogDef = new FileViewSpec();
            importCatalogDef.Name = "ImportCatalogDef";
            importCatalogDef.Label = "Import Catalog Definition:";
            importCatalogDef.DataPath = GUID;
            m_choices.Add(importCatalogDef);
            
            FileViewSpec exportCatalogDef = new FileViewSpec();
            exportCatalogDef.Name = "ExportCatalogDef";
            exportCatalogDef.Label = "Export Catalog Definition:";
            exportCatalogDef.DataPath = GUID;
            // Opens as a save-file picker that defaults to catalog_def.xml, filtered to .xml
            // files.
            exportCatalogDef.FileViewType = FileViewSpecType.SaveFile;
            exportCatalogDef.FileName = "catalog_def.xml";
            exportCatalogDef.FilterString = "Library Catalog Descriptors (*.xml)|*.xml";
            m_choices.Add(exportCatalogDef);
            

            FileViewSpec exportCatalogData = new FileViewSpec();
            exportCatalogData.Name = "ExportCatalogData";
            exportCatalogData.Label = "Export Catalog Data:";
            // Save-file picker that defaults to catalog_data.csv; case 4 reads its path.
            exportCatalogData.FileViewType = FileViewSpecType.SaveFile;
            exportCatalogData.FileName = "catalog_data.csv";
            exportCatalogData.DataPath = GUID;
            exportCatalogData.FilterString = "Formatted Catalog Snapshot (*.csv)|*.csv";
            m_choices.Add(exportCatalogData);

            m_removeCur = new LabelViewSpec();
            m_removeCur.Name = "RemoveCatalog";
            // This label text is replaced by RefreshValues.
            m_removeCur.Label = "Remove Catalog:";
            m_removeCur.Alignment = Welvoro.Comm.Specs.AlignmentTypes.CenterMiddle;
            m_removeCur.Enabled = CanRemoveCurrentCatalog;
            m_removeCur.IsAvailable = CanRemoveCurrentCatalog;
        }

        public virtual void FireLibraryTableSelected(string name, bool fireEvent)
        {
            // The name goes under "LibraryTableName" in a "LibraryTableSelected" event sent from
            // this spec with its CurrentContext. fireEvent is passed straight through to
            // FireEvent.
            Dictionary<string, object> data = new Dictionary<string, object>();
            data["LibraryTableName"] = name;
            CommandEventArgs args = new CommandEventArgs("LibraryTableSelected", this, this.CurrentContext, data);
            FireEvent(args, fireEvent);
        }
    }
}
