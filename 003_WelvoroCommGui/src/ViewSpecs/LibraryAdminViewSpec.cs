using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using System.Collections.Generic;
using System.Windows.Forms;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    /// <summary>
    /// Specification for the LibraryAdmin general settings.
    /// </summary>
    public class LibraryAdminViewSpec : PanelViewSpec
    {
        #region Private Members

        TableViewSpec m_valuesTable;
        #endregion

        #region Public Members
        #endregion

        #region Construction

        /// <summary>
        /// Constructor.
        /// </summary>
        public LibraryAdminViewSpec()
            : base()
        {
            Name = "LibraryAdmin";
            Label = "LibraryAdmin";
        }
        #endregion

        #region Private Methods

        /// <summary>
        /// Initializes the spec based on the object's state.
        /// </summary>
        /// <param name="context">The container in which to find other objects.</param>
        /// <param name="recurse">true to apply to subordinate specs.</param>
        public override void InitializeSpec(ICommContext context, bool recurse)
        {
            // Base call.
            base.InitializeSpec(context, recurse);
        }

        /// <summary>
        /// Service event called by a GUI component when any command event has
        /// been initiated by the GUI.
        /// </summary>
        /// <param name="sender">The object initiating the event.</param>
        /// <param name="args">Event property arguments.</param>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Only events from specs whose BuddyId equals this spec's GUID are handled here. The
            // buttons built below set that BuddyId, so events from other panels fall straight
            // through to the base call.
            if (sender is IViewSpec && ((IViewSpec)sender).BuddyId == GUID)
            {
                // Get our setup aid for processing
                List<ICommBase> setupSpecs = GetData(args.Context);
                // The aid stays null when GetData returns an empty list or its first entry is not
                // an IGuiSetupAid. In that case every button below does nothing.
                IGuiSetupAid aid = setupSpecs.Count > 0 && setupSpecs[0] is IGuiSetupAid ? (IGuiSetupAid)setupSpecs[0] : null;

                // Is this a press event?
                if (args.CommandName == "Pressed")
                {
                    if (sender.Name == "Refresh")
                    {
                    }
                    else if (sender.Name == "RunRebuild")
                    {
                        if (null != aid)
                        {
                            aid.GetViewSpec(args.Context).Rebuild(args.Context, true);
                        }
                    }
                    else if (sender.Name == "RunRefreshValues")
                    {
                        // The view spec is cast to IEditorViewSpec rather than IViewSpec, because
                        // only the editor interface exposes the copy operations. A view spec of
                        // another kind would throw InvalidCastException.
                        if (null != aid)
                        {
                            ((IEditorViewSpec)aid.GetViewSpec(args.Context)).RefreshValuesFromCopy(args.Context, true);
                        }
                    }
                    else if (sender.Name == "RunApplyValues")
                    {
                        if (null != aid)
                        {
                            ((IEditorViewSpec)aid.GetViewSpec(args.Context)).ApplyValuesToCopy(args.Context, true);
                        }
                    }
                }
            }
            // The base handler runs for every event, handled or not, so the buttons' presses still
            // reach it.
            base.HandleCommandEvent(sender, args);
        }
        #endregion

        #region Protected Methods

        /// <summary>
        /// Fill out the root spec node.
        /// </summary>
        /// <param name="context">The context.</param>
        protected override void buildSpec(ICommContext context)
        {
            // Setup group
            VerticalLayoutViewSpec rootSpec = new VerticalLayoutViewSpec();
            rootSpec.Name = "VerticalOverviewLayout";
            rootSpec.Height = -1;
            buildOverview(rootSpec);
            // The root layout is added before the base call, so it is already a child when
            // base.buildSpec runs.
            Add(rootSpec);

            // Base call.
            base.buildSpec(context);
        }

        /// <summary>
        /// Build the overview panel.
        /// </summary>
        /// <param name="parent">The parent panel.</param>
        private void buildOverview(VerticalLayoutViewSpec parent)
        {
            LabelViewSpec overView = new LabelViewSpec();
            overView.Name = "OverviewPanel";
            overView.Label = "Editor Overview";
            overView.Height = 20;
            parent.Add(overView);

            // Buttons
            HorizontalLayoutViewSpec buttons = new HorizontalLayoutViewSpec();
            buttons.Name = "ButtonsLayout";
            buttons.Height = 45;
            parent.Add(buttons);

            // Manual rebuild
            ButtonViewSpec runRebuild = new ButtonViewSpec();
            // These names must match the literals tested in HandleCommandEvent. Renaming one side
            // silently disconnects the button.
            runRebuild.Name = "RunRebuild";
            runRebuild.Label = "Run Rebuild";
            // Tying the button to this spec's GUID is what lets HandleCommandEvent accept its
            // press.
            runRebuild.BuddyId = GUID;
            buttons.Add(runRebuild);

            // Manual refresh
            ButtonViewSpec refreshValues = new ButtonViewSpec();
            refreshValues.Name = "RunRefreshValues";
            refreshValues.Label = "Run Refresh Values";
            refreshValues.BuddyId = GUID;
            buttons.Add(refreshValues);

            // Manual apply
            ButtonViewSpec applyValues = new ButtonViewSpec();
            applyValues.Name = "RunApplyValues";
            applyValues.Label = "Run Apply Values";
            applyValues.BuddyId = GUID;
            buttons.Add(applyValues);

            // Values
            LabelViewSpec tempTable = new LabelViewSpec();
            tempTable.Name = "TempTable";
            tempTable.Label = "Temporary (Local) Variables";
            tempTable.Height = 20;
            parent.Add(tempTable);

            // Table
            m_valuesTable = new TableViewSpec();
            // The table is kept in a field so it can be reached after construction.
            m_valuesTable.Name = "Values";
            m_valuesTable.Height = 200;
            parent.Add(m_valuesTable);

            // Columns
            ColumnViewSpec name = new ColumnViewSpec();
            name.Name = "Name";
            name.Label = "Name";
            name.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Percent;
            // The three columns each take 33.33 percent, which adds up to 99.99 rather than
            // exactly 100. Changing one width means adjusting the others to keep the total.
            name.ColumnSize = 33.33f;
            m_valuesTable.Add(name);

            // Columns
            ColumnViewSpec value = new ColumnViewSpec();
            value.Name = "Value";
            value.Label = "Value";
            value.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Percent;
            value.ColumnSize = 33.33f;
            m_valuesTable.Add(value);

            // Columns
            ColumnViewSpec type = new ColumnViewSpec();
            // Any lookup by column name must use "Type".
            type.Name = "Type";
            type.Label = "Type";
            type.ColumnType = Welvoro.Comm.Base.ColumnSizeType.Percent;
            type.ColumnSize = 33.33f;
            m_valuesTable.Add(type);

            // Spacer
            parent.Add(new LabelViewSpec());
        }
        #endregion
    }
}
