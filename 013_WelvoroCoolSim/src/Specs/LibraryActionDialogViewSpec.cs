using System.Collections.Generic;
using System.ComponentModel;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.ViewSpecGroups;
using Welvoro.Comm.Gui.ViewSpecs;


namespace Welvoro.CoolSim.Specs
{
    /* This view spec pops up a small modal dialog with a library item search so the user can select an item
     * and run the library action on it.
     */
    public class LibraryActionDialogViewSpec : StandardFormViewSpec
    {
        // State properties
        string m_currentLibraryName = null;
        /// <summary>
        /// Holds the library name for the dialog. It is read and written through the state system.
        /// </summary>
        [StatePropertyAttribute(FieldTypes.Text)]
        [Category("LibraryTableActionDialogViewSpec")]
        [Description(".")]
        public virtual string CurrentLibraryName
        {
            get { return m_currentLibraryName; }
            set { m_currentLibraryName = value; }
        }

        // Local variables
        GroupSelectorViewSpec m_choices;
        /// <summary>
        /// Created in buildSpec. HandleCommandEvent uses it, so the spec must be built before the
        /// dialog closes with OK.
        /// </summary>
        Comm.Gui.ViewSpecGroups.LibraryItemSearchViewSpec m_libItems = null;

        // Standard constructor for LibraryActionDialogViewSpec
        public LibraryActionDialogViewSpec()
        {
            // Modal OK/Cancel dialog that stays hidden until Activate.
            FormButtonType = Comm.Gui.Interfaces.StandardFormButtonType.CancelOk;
            IsModal = true;
            Visible = false;
        }

        //===========
        // Methods: LibraryActionDialogViewSpec (instance)
        //===========

        // Initialize the spec

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context); // Always do first

            //Populate the data item receive list. Do this by using the dataSystem AddDataItem
            // (note there are other effective way to do this, the direct design file way may 
            // be easier).
            IApplicationComm app = context.CurrentApplication;
            IDataSystem system = app.GetDataSystem(context);
            // Registers this dialog under "LibrarySelected" so the library browser can react to a
            // choice made here.
            system.AddDataItem("LibrarySelected", "LibraryActionDialog", GUID, context);
        }

        // Handle command events
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Acts only on its own close event with result "OK". Cancel or other closes go to the
            // base handler. args.Data must hold "DialogResults", or the lookup throws.
            if (args.CommandName == "DialogClosingResults" && sender == this && args.Data["DialogResults"] as string == "OK")
            {
                int buttonindex = m_libItems.SelectedIndex;
                 
                // Runs the library action on the item chosen in the search.
                m_libItems.PerformLibraryAction(args.Context);
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
            
        }

        // Activate the form. Must be overriden in all subclasses which open windows, 
        //either windows or graphics windows.
        public override void Activate(ICommContext context, bool recurse)
        {
            
            // Build, initialize and reset run only the first time, while no control exists. Later
            // activations only refresh and lay out.
            if (ControlProxy == null)
            {
                // Build it into to working state
                Rebuild(context, true);

                // Intialize from model
                InitializeControl(context, true);

                // Insert model data into the UI
                Reset(context, true);
            }

            // Load live data in the spec into the UI and do layout.
            RefreshValues(context, true);
            PerformLayout(context, true);

            base.Activate(context, recurse);
        }


        protected override void buildSpec(ICommContext context)
        {

            // Removes earlier child specs so a rebuild does not duplicate the layout.
            Clear<Comm.Gui.Interfaces.IViewSpec>();

            Comm.Gui.ViewSpecs.VerticalLayoutViewSpec verticalLayout = new Comm.Gui.ViewSpecs.VerticalLayoutViewSpec();
            verticalLayout.Name = "TopTable";
            // The last row fills the leftover height, so the empty label below takes the slack and
            // the search keeps its size.
            verticalLayout.AutoKeepLastRowToFill = true;
            Add(verticalLayout);

            m_libItems = new Comm.Gui.ViewSpecGroups.LibraryItemSearchViewSpec();
            m_libItems.Name = "SelectLibrary";
            // The search binds its data to this dialog's GUID.
            m_libItems.DataPath = GUID;
            m_libItems.MinimumHeight = 100;
            verticalLayout.Add(m_libItems);
            
            // Empty filler row for AutoKeepLastRowToFill.
            LabelViewSpec dummy = new LabelViewSpec();
            verticalLayout.Add(dummy);

        }

    }
}
