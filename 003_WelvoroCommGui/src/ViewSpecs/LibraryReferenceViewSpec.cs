/*
 * Backs a text-box-and-button field with a modal picker form in which the user chooses a data
 * library, one of its catalog tables and a primary filter value, then browses matching rows in a
 * pagination panel. The form and its controls are built on the first OpenLibraryChooser call and
 * reused after that. Every dialog control carries this spec's GUID as BuddyId, so its command
 * events come back through HandleCommandEvent, which dispatches on the command name and the
 * sender's Name. The table name and filter value live in named string children that the Catalog
 * and filter choices bind to by data path. When a table is set, selection changes end in
 * RefreshPagination handing the where-lists to the pagination panel.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Singletons;
namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// The dialog control fields below stay null until buildChooserSpecs runs, so methods that
    /// touch them assume OpenLibraryChooser has already been called once.
    /// </summary>
    public class LibraryReferenceViewSpec : TextBoxAndButtonViewSpec
    {
        /// <summary>
        /// Modal picker form; null until the first OpenLibraryChooser call, then reused on every
        /// later opening.
        /// </summary>
        private StandardFormViewSpec m_chooser;
        private ComboAndButtonViewSpec m_library;
        private ChoiceViewSpec m_table;
        private PaginationPanelViewSpec m_paginationPanel;
        private ChoiceViewSpec m_primaryFilterChoice;
        /// <summary>
        /// A plain string, unlike the table and filter names, which live in child StringComm items
        /// so that dialog controls can bind to them by data path.
        /// </summary>
        private string m_currentLibraryName;
        private StringComm m_currentTableName;
        private StringComm m_currentPrimaryFilter;
        private StringComm m_currentPrimaryFilterValue;        
        
        private PanelViewSpec m_mainPanel;

        /// <summary>
        /// Comma-separated lists; RefreshPagination passes WhereFields and WhereValueFields to the
        /// pagination panel as parallel field and value lists, and setSelectedPrimaryChoice
        /// rewrites the last value.
        /// </summary>
        protected string m_whereFields;
        protected string m_whereColumnFields;
        protected string m_whereValueFields;
        protected string m_forTypeNames;

        /// <summary>
        /// Id reported by a Selected command from a buddy control while the chooser is open;
        /// cleared at the start of each opening.
        /// </summary>
        private string m_currentSelectedId;


        [Welvoro.Comm.Base.StateProperty(FieldTypes.Text)]
        [System.ComponentModel.Category("LibraryReferenceViewSpec")]
        [System.ComponentModel.Description(".")]
        public virtual string CurrentLibraryName
        {
            get { return m_currentLibraryName; }
            set
            { m_currentLibraryName = value; }
        }

        /// <summary>
        /// Reads and writes go through the child StringComm, so the Catalog choice bound to its
        /// data path sees the same value.
        /// </summary>
        [System.ComponentModel.Browsable(false)]
        public virtual string CurrentTableName
        {
            get { return m_currentTableName.Value; }
            set { m_currentTableName.Value = value; }
        }

        [System.ComponentModel.Browsable(false)]
        public virtual string CurrentPrimaryFilterName
        {
            get { return m_currentPrimaryFilter.Value; }
            set { m_currentPrimaryFilter.Value = value; }
        }

        [System.ComponentModel.Browsable(false)]
        public virtual string CurrentPrimaryFilterValue
        {
            get { return m_currentPrimaryFilterValue.Value; }
            set { m_currentPrimaryFilterValue.Value = value; }
        }
                

        [Welvoro.Comm.Base.StateProperty(FieldTypes.Text)]
        public virtual string WhereFields
        {
            get { return m_whereFields; }
            set { m_whereFields = value; }
        }

        [Welvoro.Comm.Base.StateProperty(FieldTypes.Text)]
        public virtual string WhereColumnFields
        {
            get { return m_whereColumnFields; }
            set { m_whereColumnFields = value; }
        }

        [Welvoro.Comm.Base.StateProperty(FieldTypes.Text)]
        public virtual string WhereValueFields
        {
            get { return m_whereValueFields; }
            set { m_whereValueFields = value; }
        }

        /// <summary>
        /// Passed to the localization lookup that builds the filter choice's label in
        /// OpenLibraryChooser.
        /// </summary>
        [Welvoro.Comm.Base.StateProperty(FieldTypes.Text)]
        public virtual string ForTypeNames
        {
            get { return m_forTypeNames; }
            set { m_forTypeNames = value; }
        }


        /// <summary>
        /// The three child names also form the last segment of the data paths built in
        /// buildDialogSpecs, so renaming one breaks the binding of the matching control. Each
        /// starts empty, which the table and filter logic treats as nothing selected.
        /// </summary>
        public LibraryReferenceViewSpec()
        {
            m_type = ControlTypes.LibraryReference;
            m_currentTableName = new StringComm();
            m_currentTableName.Name = "Current Table Name";
            m_currentTableName.Value = string.Empty;
            this.Add(m_currentTableName);
            m_currentPrimaryFilter = new StringComm();
            m_currentPrimaryFilter.Name = "Current Primary Filter";
            m_currentPrimaryFilter.Value = string.Empty;
            this.Add(m_currentPrimaryFilter);
            m_currentPrimaryFilterValue = new StringComm();
            m_currentPrimaryFilterValue.Name = "Current Primary Filter Value";
            m_currentPrimaryFilterValue.Value = string.Empty;
            this.Add(m_currentPrimaryFilterValue);
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            return true;
        }


        public virtual void OpenLibraryChooser(ICommContext context)
        {
            // Cleared so that only a selection made during this opening is written back at the
            // end.
            m_currentSelectedId = string.Empty;
            // First call only: build the form and its controls, then initialize and update them
            // once.
            if (m_chooser == null)
            {
                buildChooserSpecs(context);
                m_chooser.InitializeSpec(context, true);
                m_chooser.UpdateSpec(context, true);
            }
            // The label is the en-US localized text of CurrentPrimaryFilterName for ForTypeNames,
            // followed by a colon; it is set on every opening, so a changed filter name shows up.
            m_primaryFilterChoice.Label = context.CurrentMainApplication.GetDataSystem(context).GetLocalizationItem(CurrentPrimaryFilterName, true, ForTypeNames, "", "", -1, "en-US", context) + ":";
            m_chooser.Rebuild(context, true);
            m_chooser.InitializeControl(context, true);
            m_chooser.Opacity = 0;
            m_chooser.Reset(context, true);
            // Libraries load before the catalog because updateLibraryNames settles
            // CurrentLibraryName, falling back to the first library when it is empty, and
            // updateCatalog then reads that name.
            updateLibraryNames(CurrentLibraryName, context);
            updateCatalog(CurrentLibraryName, context);
            m_chooser.RefreshValues(context, true);
            m_chooser.PerformLayout(context, true);
            m_chooser.Activate(context, false);
            // A non-empty id stored by the Selected command becomes the field's value, and a value
            // change is raised.
            if (!String.IsNullOrEmpty(m_currentSelectedId))
            {
                ((IValue<string>)ControlProxy).Value = m_currentSelectedId;
                FireValueChanged(true);
            }
        }
        /// <summary>
        /// The form's BuddyId and DataPath are both this spec's GUID. The three ButtonLabels
        /// entries match the Button1Button2Button3 button type.
        /// </summary>
        protected virtual void buildChooserSpecs(ICommContext context)
        {
            m_chooser = new StandardFormViewSpec();
            m_chooser.BuddyId = GUID;
            m_chooser.FormButtonType = StandardFormButtonType.Button1Button2Button3;
            m_chooser.FormSizeType = StandardFormSizeType.LargeMediumTall;
            m_chooser.FormPositionType = StandardFormPositionType.ApplicationCentered;
            m_chooser.FormType = StandardFormType.Manual;
            m_chooser.IsModal = true;
            m_chooser.AllowMinimize = false;
            m_chooser.DataPath = GUID;
            m_chooser.ButtonLabels = "OK,Remove Link,Cancel";
            m_chooser.SmallIconResource = SmallIconResource;
            buildDialogSpecs(context);
            m_chooser.Add(m_mainPanel);
            m_chooser.Label = @"Library Item Picker";
            // buildDialogSpecs has already filled m_mainPanel, so the form has its content when it
            // is added as a child and built.
            Add(m_chooser);
            m_chooser.BuildSpec(context, true);
        }
        protected override void buildSpec(ICommContext context)
        {
           
        }

        /// <summary>
        /// Lays out one bordered group holding the library combo, catalog choice and filter choice,
        /// above the pagination panel. HandleCommandEvent matches each control by BuddyId equal to
        /// this GUID and by the Names Library, Catalog and PrimaryFilterChoice, so those names must
        /// stay in step with the handler.
        /// </summary>
        protected virtual void buildDialogSpecs(ICommContext context)
        {
            m_mainPanel = new PanelViewSpec();
            m_mainPanel.Name = "MainLibRefPanel";
            VerticalLayoutViewSpec mainVertLayout = new VerticalLayoutViewSpec();
            mainVertLayout.Name = "MainLibRefLayout";
            mainVertLayout.Height = -1;
            mainVertLayout.Width = -1;
            m_mainPanel.Add(mainVertLayout);

            LineGroupViewSpec lineGroup = new LineGroupViewSpec();
            lineGroup.Name = "MainLibRefLineGroup";
            lineGroup.ShowBorder = true;
            mainVertLayout.Add(lineGroup);
            m_library = new ComboAndButtonViewSpec();
            m_library.Name = @"Library";
            m_library.Label = @"Library:";
            m_library.BuddyId = GUID;
            m_library.Height = 35;            
            m_library.MaximumWidth = 250;
            // The library picker dialog is found by path. The combo stores its GUID as DataPath
            // only when exactly one view spec matches, and the combo's Checked handler needs that
            // DataPath to open the picker.
            string path = @"$(CurrentApplication)/Dialogs/[0]/CommonDialogs/LibraryPicker";
            List<ICommBase> specList = SearchManager.Instance.PathSearch(path, context);
            if (specList.Count == 1 && specList[0] is IViewSpec)
            {
                m_library.DataPath = ((IViewSpec)specList[0]).GUID;
            }
            lineGroup.Add(m_library);
            m_table = new ChoiceViewSpec();
            m_table.Name = @"Catalog";
            m_table.Label = @"Catalog:";
            m_table.BuddyId = GUID;
            m_table.Width = -1;
            m_table.Height = 35;
            m_table.MaximumWidth = 250;
            // Binds to the Current Table Name child added in the constructor.
            m_table.DataPath = this.GUID + "/Current Table Name";
            lineGroup.Add(m_table);
            m_primaryFilterChoice = new ChoiceViewSpec();
            m_primaryFilterChoice.Name = @"PrimaryFilterChoice";
            m_primaryFilterChoice.Label = @"Filter By:";
            m_primaryFilterChoice.BuddyId = GUID;
            m_primaryFilterChoice.Width = -1;
            m_primaryFilterChoice.Height = 50;
            m_primaryFilterChoice.MaximumWidth = 250;
            // Binds to the Current Primary Filter Value child, so the chosen filter lands in
            // CurrentPrimaryFilterValue.
            m_primaryFilterChoice.DataPath = this.GUID + "/Current Primary Filter Value";
            lineGroup.Add(m_primaryFilterChoice);
            m_paginationPanel = new PaginationPanelViewSpec();
            m_paginationPanel.Name = @"Pagination";
            m_paginationPanel.DragEnabled = false;
            m_paginationPanel.Height = -1;
            m_paginationPanel.Width = -1;
            m_paginationPanel.BuddyId = GUID;
            mainVertLayout.Add(m_paginationPanel);
        }

        protected virtual void updateFromProxy(string name, ICommContext context)
        {
            string libName = ((IValue)m_table.ControlProxy).StringValue;
            updateCatalog(libName, context);
        }

        /// <summary>
        /// An unknown library name returns with nothing changed. Otherwise the method lists the
        /// library's direct table children, selects the first one (or empty when there are none)
        /// and fills the Catalog choice. When a table is selected, it copies that table's display
        /// and where-by-column fields into the pagination panel and refreshes it. Example: a
        /// library with tables Parts and Tools gives Choices "Parts,Tools" and CurrentTableName
        /// "Parts".
        /// </summary>
        protected virtual void updateCatalog(string libName, ICommContext context)
        {
            ILibraryComm lib = context.CurrentMainApplication.GetLibrary(libName);
            if (lib == null) { return; }
            List<string> tables = new List<string>();
            foreach (ILibraryTableComm t in lib.GetCommChildren<ILibraryTableComm>(false))
            {
                tables.Add(t.Name);
            }
            CurrentLibraryName = lib.Name;
            if (tables.Count > 0)
            {
                CurrentTableName = tables[0];
            }
            else
            {
                CurrentTableName = string.Empty;
            }
            m_table.Choices = StringUtilities.JoinByComma(tables);
            // CurrentLibraryName was set to lib.Name above, so setSelectedLibrary finds the names
            // equal and leaves the selection as it is.
            setSelectedLibrary(lib, context);
            m_table.RefreshValues(context, true);
            // Runs after the table is set because updatePrimaryChoices looks up the filter of
            // CurrentTableName.
            setSelectedPrimaryChoice(context);
            if (!String.IsNullOrEmpty(CurrentTableName))
            {
                // The cast requires the named table child to be a LibraryTableComm.
                m_paginationPanel.DisplayFields = ((LibraryTableComm)lib[CurrentTableName]).DisplayFields;
                m_paginationPanel.SearchResultFields = ((LibraryTableComm)lib[CurrentTableName]).WhereByColumnFields;
            }
            if (!String.IsNullOrEmpty(CurrentTableName))
            {
                RefreshPagination(context);
            }            
        }
        /// <summary>
        /// Branches are tried in order and the first match wins; anything unmatched goes to the
        /// base handler. Events from dialog controls are recognised by a sender BuddyId equal to
        /// this GUID and then told apart by the sender's Name.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "DialogClosingResults" && sender == this)
            {
                // Only a Cancel result clears the linked document and raises a value change; any
                // other result leaves the link as it is.
                if (args.Data.ContainsKey("DialogResults") && (string)args.Data["DialogResults"] == "Cancel")
                {
                    ClearReferenceDocument(args.Context);
                    FireValueChanged(true);
                }
            }
            else if (args.CommandName == "Checked" && sender == this)
            {
                // A Checked command raised by this spec itself opens the picker form.
                OpenLibraryChooser(args.Context);
            }
            else if (args.CommandName == "ValueChanged" && sender is ChoiceViewSpec && ((ChoiceViewSpec)sender).BuddyId == GUID)
            {
                IViewSpec spec = (IViewSpec)sender;
                if (spec.Name == "Library")
                {
                    // A library change reloads the catalog, table and filter for the newly chosen
                    // name.
                    string libName = ((IValue)spec.ControlProxy).StringValue;
                    updateCatalog(libName, args.Context);
                    
                }
                else if (spec.Name == "Catalog")
                {
                    // A new catalog selection makes the choice's value CurrentTableName, then
                    // refreshes the filter and the paging.
                    setSelectedCatalog(args.Context);
                }
                else if (spec.Name == "PrimaryFilterChoice")
                {
                    // The filter value is written into WhereValueFields before paging, so the new
                    // value is part of the search.
                    setSelectedPrimaryChoice(args.Context);
                    RefreshPagination(args.Context);
                }
            }
            else if (args.CommandName == "Checked" && sender is ComboAndButtonViewSpec && ((ComboAndButtonViewSpec)sender).BuddyId == GUID)
            {
                IViewSpec b = (IViewSpec)sender;
                if (b.Name == "Library" && !String.IsNullOrEmpty(b.DataPath))
                {
                    // The combo's DataPath holds the GUID of the picker found in buildDialogSpecs;
                    // that dialog is pointed at this spec and then shown.
                    IViewSpec spec = SearchManager.Instance.GetGuidById<IViewSpec>(b.DataPath, args.Context);
                    spec.DataPath = GUID;
                    spec.Activate(args.Context, false); 
                }
            }
            else if (args.CommandName == "LibrarySelected" && sender is IViewSpec && ((IViewSpec)sender).BuddyId == GUID)
            {
                // The chosen name comes from the LibraryName entry of the event data.
                string libName = (string)args.Data["LibraryName"];
                ILibraryComm lib = args.Context.CurrentMainApplication.GetLibrary(libName);
                updateLibraryNames(libName, args.Context);
                ((IValue<string>)m_library.ControlProxy).Value = libName;
                setSelectedLibrary(lib, args.Context);
                m_library.FireValueChanged(true);
                RefreshPagination(args.Context);
            }
            else if (args.CommandName == "Selected" && sender is IViewSpec && ((IViewSpec)sender).BuddyId == GUID)
            {
                // A missing or non-string id is ignored, leaving any earlier id in place.
                if (args.Data.ContainsKey("SelectedId") && args.Data["SelectedId"] is string)
                {
                    m_currentSelectedId = (string)args.Data["SelectedId"];
                }
            }
            else if (args.CommandName == "ValueChanged" && sender is FilterViewSpec && ((FilterViewSpec)sender).BuddyId == GUID)
            {
                updateFilter(args.Context);
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }

        /// <summary>
        /// Fills the Library combo with every library name, then picks the current library: the
        /// first library when libName is empty and any exist, otherwise libName as given. A table
        /// is chosen only when none is set yet, taking that library's first table, and the
        /// pagination panel receives both names. Example: with libName empty and libraries A and B,
        /// CurrentLibraryName becomes A, and with no current table, A's first table.
        /// </summary>
        protected void updateLibraryNames(string libName, ICommContext context)
        {
            List<ILibraryComm> libs = context.CurrentMainApplication.GetLibraries();
            List<string> libraryList = new List<string>();
            foreach (ILibraryComm l in libs)
            {
                libraryList.Add(l.Name);
            }
            m_library.Choices = StringUtilities.JoinByComma(libraryList);
            m_library.RefreshValues(context, true);
            if (String.IsNullOrEmpty(libName) && libraryList.Count > 0)
            {
                CurrentLibraryName = libraryList[0];
            }
            else
            {
                CurrentLibraryName = libName;
            }
            m_paginationPanel.LibraryName = CurrentLibraryName;
            if (String.IsNullOrEmpty(CurrentTableName))
            {
                ILibraryComm lib = context.CurrentMainApplication.GetLibrary(CurrentLibraryName);
                if (lib != null)
                {
                    List<string> tables = new List<string>();
                    foreach (ILibraryTableComm t in lib.GetCommChildren<ILibraryTableComm>(false))
                    {
                        tables.Add(t.Name);
                    }
                    if (tables.Count > 0)
                    {
                        CurrentTableName = tables[0];
                    }
                }
            }
            m_paginationPanel.TableName = CurrentTableName;
        }

        /// <summary>
        /// Hands the where-lists and the current library and table to the pagination panel and
        /// marks it ready. It then resets, refreshes, activates and lays out the panel, in that
        /// order. When WhereFields and WhereValueFields differ in count, exactly one trailing field
        /// is dropped, whatever the size of the difference: fields A,B,C with values x,y give A,B,
        /// and field A with values x,y gives no fields.
        /// </summary>
        public void RefreshPagination(ICommContext context)
        {
            ILibraryComm lib =  context.CurrentMainApplication.GetLibrary(CurrentLibraryName);
            string searchFields = WhereFields;
            if (StringUtilities.SplitByComma(WhereFields).Count != StringUtilities.SplitByComma(WhereValueFields).Count)
            {
                List<string> fields = StringUtilities.SplitByComma(WhereFields);
                fields.Remove(fields[fields.Count - 1]);
                searchFields = StringUtilities.JoinByComma(fields);
            }
            m_paginationPanel.WhereFields = searchFields;
            m_paginationPanel.WhereValues = WhereValueFields;
            m_paginationPanel.LibraryName = CurrentLibraryName;
            m_paginationPanel.TableName = CurrentTableName;
            m_paginationPanel.SetIsReadyToPaginate(true);
            m_paginationPanel.Reset(context, true);
            m_paginationPanel.RefreshValues(context, true);
            m_paginationPanel.Activate(context, true);
            m_paginationPanel.PerformLayout(context, true);
        }


        /// <summary>
        /// Only a proxy implementing IReferenceLink carries a document. Any other proxy yields null
        /// here, so HasReferenceDocument is false and SetReferenceDocument does nothing.
        /// </summary>
        public IDocumentComm GetReferenceDocument(ICommContext context)
        {
            if (ControlProxy is IReferenceLink)
            {
                return ((IReferenceLink)ControlProxy).ReferenceObject;
            }
            return null;
        }

        public void SetReferenceDocument(IDocumentComm doc, ICommContext context)
        {
            if (ControlProxy is IReferenceLink)
            {
                ((IReferenceLink)ControlProxy).ReferenceObject = doc;
            }
        }

        public bool HasReferenceDocument(ICommContext context)
        {
            return GetReferenceDocument(context) != null;
        }

        /// <summary>
        /// Setting null through SetReferenceDocument is how the link is removed.
        /// </summary>
        public void ClearReferenceDocument(ICommContext context)
        {
            SetReferenceDocument(null, context);
        }

        private void updateFilter(ICommContext context)
        {
        }

        /// <summary>
        /// Acts only for a non-null library whose name differs from CurrentLibraryName. It shows
        /// that name in the combo and takes the first entry of the Catalog choices as they stand as
        /// the table (empty when there are none), then lets setSelectedCatalog refresh the catalog,
        /// filter and paging.
        /// </summary>
        private void setSelectedLibrary(ILibraryComm lib, ICommContext context)
        {
            if (lib != null && CurrentLibraryName != lib.Name)
            {
                CurrentLibraryName = lib.Name;
                ((IValue<string>)m_library.ControlProxy).Value = CurrentLibraryName;
                if (StringUtilities.SplitByComma(m_table.Choices).Count > 0)
                {
                    CurrentTableName = StringUtilities.SplitByComma(m_table.Choices)[0];
                }
                else
                {
                    CurrentTableName = string.Empty;
                }
                m_library.RefreshValues(context, true);
                m_library.PerformLayout(context, true);
                setSelectedCatalog(context);
            }
        }

        /// <summary>
        /// Works only when the Library combo shows the name of an existing library. The Catalog
        /// choice's value replaces CurrentTableName only when it is non-empty and different, so an
        /// empty choice keeps the previous table; paging is refreshed only when a table is set.
        /// </summary>
        private void setSelectedCatalog(ICommContext context)
        {
            string libName = ((IValue)m_library.ControlProxy).StringValue;
            if (!string.IsNullOrEmpty(libName) && context.CurrentMainApplication.GetLibrary(libName) != null)
            {
                if (!String.IsNullOrEmpty(m_table.ProxyStringValue) &&  m_table.ProxyStringValue != CurrentTableName)
                {
                    CurrentTableName = m_table.ProxyStringValue;
                }
                m_table.RefreshValues(context, true);
                m_table.PerformLayout(context, true);                
                setSelectedPrimaryChoice(context);
                if (!String.IsNullOrEmpty(CurrentTableName))
                {
                    RefreshPagination(context);
                }
            }
        }
        
        /// <summary>
        /// Puts CurrentPrimaryFilterValue at the end of WhereValueFields: with more than two values
        /// the last one is overwritten, otherwise the value is appended. Example: a,b,c becomes
        /// a,b,v and a,b becomes a,b,v, while a single value a becomes a,v.
        /// </summary>
        private void setSelectedPrimaryChoice(ICommContext context)
        {
            List<string> whereVals = StringUtilities.SplitByComma(WhereValueFields);
            if (whereVals.Count > 2)
            {
                whereVals[whereVals.Count - 1] = CurrentPrimaryFilterValue;
            }
            else
            {
                whereVals.Add(CurrentPrimaryFilterValue);
            }
            WhereValueFields = StringUtilities.JoinByComma(whereVals);
            //the fields were not valid, we need to make new ones, above we assumed the filter matched the passed in value
            if (String.IsNullOrEmpty(m_primaryFilterChoice.Choices))
            {
                // Choices are computed only while the filter choice is empty, and once filled they
                // are kept on later calls. If the list with the new value yields no choices, the
                // value is taken out again, and the rest both supplies the choices and becomes
                // WhereValueFields.
                updatePrimaryChoices(StringUtilities.JoinByComma(whereVals), context);
                if (String.IsNullOrEmpty(m_primaryFilterChoice.Choices))
                {
                    whereVals.Remove(CurrentPrimaryFilterValue);
                    updatePrimaryChoices(StringUtilities.JoinByComma(whereVals), context);
                    WhereValueFields = StringUtilities.JoinByComma(whereVals);
                }
            }

            m_primaryFilterChoice.Reset(context, true);
            m_primaryFilterChoice.RefreshValues(context, true);
            m_primaryFilterChoice.PerformLayout(context, true);
        }

        /// <summary>
        /// Asks the current table's filter, cast to CatalogFilterContainer, for the values allowed
        /// under the given comma list, and uses the result as both the shown and the available
        /// choices. CurrentLibraryName and CurrentTableName must name an existing library and
        /// table.
        /// </summary>
        private void updatePrimaryChoices(string whereVals, ICommContext context)
        {
            CatalogFilterContainer filter = (CatalogFilterContainer)context.CurrentMainApplication.GetLibrary(CurrentLibraryName).GetTable(CurrentTableName, context).Filter;
            m_primaryFilterChoice.Choices = m_primaryFilterChoice.AvailableChoices = filter.GetFilterValues(whereVals, context);
        }

        /// <summary>
        /// Walks three levels of tree-node children and collects their labels as pairs of a top
        /// label with a list of pairs, each holding a second-level label and its third-level
        /// labels.
        /// </summary>
        private void refreshFilterMap()
        {
            List<CBPair<string, List<CBPair<string, List<string>>>>> filterMap = new List<CBPair<string, List<CBPair<string, List<string>>>>>();
            foreach (ITreeNodeViewSpec tree in this.GetCommChildren<ITreeNodeViewSpec>(false))
            {
                CBPair<string, List<CBPair<string, List<string>>>> parentMap = new CBPair<string,List<CBPair<string,List<string>>>>();
                parentMap.First = tree.Label;
                List<ITreeNodeViewSpec> firstTree = tree.GetCommChildren<ITreeNodeViewSpec>(false);
                parentMap.Second = new List<CBPair<string, List<string>>>();
                foreach (ITreeNodeViewSpec firstTreeNode in firstTree)
                {
                    CBPair<string, List<string>> child = new CBPair<string, List<string>>();
                    child.First = firstTreeNode.Label;
                    List<ITreeNodeViewSpec> secondTree = firstTreeNode.GetCommChildren<ITreeNodeViewSpec>(false);
                    child.Second = new List<string>();
                    foreach (ITreeNodeViewSpec secondTreeNode in secondTree)
                    {
                        child.Second.Add(secondTreeNode.Label);
                    }
                    parentMap.Second.Add(child);
                }
                filterMap.Add(parentMap);
            }
        }
    }
}
