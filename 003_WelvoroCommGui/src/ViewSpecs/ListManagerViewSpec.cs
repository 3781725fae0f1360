/*
 * Edits a list of item lists in a grid: the top row holds a table of items, Insert/Remove buttons
 * and an optional description panel, and the bottom row holds input views for the selected item.
 * RefreshValues fills one table row per item from the column fields and rebuilds m_selMap, which
 * maps each item's first-column value to its row. Reset, redoInputs and HandleCommandEvent find
 * the selection through that map, so a refresh must come before them. Button presses, table clicks
 * and input edits come back through HandleCommandEvent, matched by BuddyId against this spec's
 * GUID.
 */
using System;
using System.ComponentModel;
using System.Collections.Generic;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;
using System.ComponentModel.Design;
using Welvoro.Comm.Context;


namespace Welvoro.Comm.Gui.ViewSpecs

{
   /// <summary>
   /// T is the edited list, and its elements are cast to U when read. The spec itself is a panel
   /// that hosts the whole grid.
   /// </summary>
   public class ListManagerViewSpec<T, U> : PanelViewSpec, IValueSpec<T> where T : IAtomListList where U : IAtomList
   {
      protected GridLayoutViewSpec m_group;

      #region Properties

      protected string m_editingType;

      [StateProperty(FieldTypes.Text)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual string EditingType { get { return m_editingType; } set { m_editingType = value; } }

      protected string m_editingItemLabel;

      [StateProperty(FieldTypes.Text)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual string EditingItemLabel { get { return m_editingItemLabel; } set { m_editingItemLabel = value; } }

      protected LineGroupViewSpec m_lineGroup;

      protected TableViewSpec m_lineItems;

      /// <summary>
      /// These are the field names read from each item to fill the table columns. The value of the
      /// first field is also the item's key in m_selMap, so this list must not be empty once data
      /// is shown.
      /// </summary>
      protected List<string> m_colFields;
						
      [StateProperty(FieldTypes.Text)]
      [Category("ListManagerViewSpec"), Description("columns of table view")]
      public virtual string ColumnFieldsToDisplay { get { return StringUtilities.JoinByComma(m_colFields); } set { m_colFields = StringUtilities.SplitByComma(value); } }

      /// <summary>
      /// Holds the header text for each column, at the same index as m_colFields. refreshInputs
      /// labels input views from index 1 upward, so this list needs one entry more than the
      /// selected item has atoms.
      /// </summary>
      protected List<string> m_colFieldsDisplayNames;

      [StateProperty(FieldTypes.Text)]
      [Category("ListManagerViewSpec"), Description("columns of table view")]
      public virtual string ColumnFieldsDisplayNames { get { return StringUtilities.JoinByComma(m_colFieldsDisplayNames); } set { m_colFieldsDisplayNames = StringUtilities.SplitByComma(value); } }

      protected int m_maxInputs = 2;

      [StateProperty(FieldTypes.Integer)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual int MaxInputs{ get { return m_maxInputs; } set { m_maxInputs = value; } }

      protected int m_gridWidth = -1;

      [StateProperty(FieldTypes.Integer)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual int GridHeight { get { return m_gridHeight; } set { m_gridHeight = value; } }

      protected int m_gridHeight = -1;

      /// <summary>
      /// When positive, buildSpec uses this value as the left column's percent size instead of
      /// letting that column fill.
      /// </summary>
      [StateProperty(FieldTypes.Integer)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual int GridWidth { get { return m_gridWidth; } set { m_gridWidth = value; } }

      /// <summary>
      /// The constructor overrides this default to false, and buildSpec copies the value to the
      /// item table.
      /// </summary>
      protected bool m_showLineNumbers = true;

      [StateProperty(FieldTypes.Boolean)]
      [Category("ListManagerViewSpec"), Description("type to edit")]
      public virtual bool ShowLineNumbers { get { return m_showLineNumbers; } set { m_showLineNumbers = value; } }

      /// <summary>
      /// The key is each item's first-column value and the value is its row index. RefreshValues
      /// rebuilds the map, and when two items share a key the later row wins.
      /// </summary>
      protected Dictionary<string, int> m_selMap;

      /// <summary>
      /// Holds the buttons under the names "Insert" and "Remove". Reset indexes both, so
      /// buildButtons must have run first.
      /// </summary>
      protected Dictionary<string, ButtonViewSpec> m_buttons;

      protected IViewSpec m_desc;

      private PanelViewSpec m_descLayout;

      #endregion

      #region IValueSpec implementations

      /// <summary>
      /// Passes through to the control proxy only when it implements IValue&lt;T&gt;. Otherwise
      /// reads give default(T) and writes are dropped.
      /// </summary>
      public T ProxyValue
      {
         get
         {
            if (ControlProxy is IValue<T>) { return (ControlProxy as IValue<T>).Value; }
            return default(T);
         }
         set
         {
            if (ControlProxy is IValue<T>) { (ControlProxy as IValue<T>).Value = value; }
         }
      }

      public object ProxyRawValue
      {
         get { return new Object(); }
         set { }
      }

      public string ProxyStringValue
      {
         get { return ""; }
         set { }
      }

      public string LastRawValue
      {
         get { return ""; }
         set { }
      }

      #endregion

      #region construction

      public ListManagerViewSpec()
         : base()
      {
         m_type = ControlTypes.Panel;
         m_editingItemLabel = "Item";
         m_colFieldsDisplayNames = new List<string>();
         m_colFields = new List<string>();
         m_selMap = new Dictionary<string, int>();
         m_buttons = new Dictionary<string, ButtonViewSpec>();
         Dock = Comm.Specs.AlignmentTypes.DockFill;
         m_setAutoSizeAtLayout = true;
         ShowLineNumbers = false;
      }

      #endregion

      /// <summary>
      /// Stores the description view. If buildSpec has already made the description panel, the view
      /// is added now; otherwise buildSpec adds it when it runs.
      /// </summary>
      public void SetDescriptionViewSpec(IViewSpec desc, ICommContext context)
      {
         m_desc = desc;
         if (m_descLayout != null) { m_descLayout.Add(m_desc); }
      }

      /// <summary>
      /// Creates both buttons from parallel arrays, and all stay disabled until Reset finds a
      /// selection. BuddyId set to this spec's GUID routes their presses to the first branch of
      /// HandleCommandEvent.
      /// </summary>
      protected virtual void buildButtons(IViewSpec parent, ICommContext context)
      {
         string[] names = new string[] { "Insert", "Remove" };
         string[] resourceIds = new string[] { "Insert.png", "Remove.png" };
         string[] descriptions = new string[] { "Insert", "Remove" };
         for (int i = 0; i < names.Length; i++)
         {
            ButtonViewSpec button = new ButtonViewSpec();
            button.Name=names[i];
            button.ResourceId=resourceIds[i];
            button.Label=descriptions[i];
            button.BuddyId = GUID;
            button.Width= 75;
            button.LeftPadding=2;
            button.RightPadding=2;
            button.LeftMargin=0;
            button.LeftPadding=0;
            button.Enabled=false;
            m_buttons[names[i]] = button;
            parent.Add(button);
         }
      }

      /// <summary>
      /// Returns the item whose key matches SelectedId. Otherwise it falls back to the first item
      /// and also makes it the selection; on an empty list it returns default(U).
      /// </summary>
      public virtual U GetSelectedList(ICommContext context)
      {
         T t = GetListData(context);
         if (!string.IsNullOrEmpty(SelectedId))
         {
            if (t.Contains(SelectedId)) { return (U)t[SelectedId]; }
         }
         if (t.Count > 0)
         {
            SelectedId = t[0].Name;
            return (U)t[0];
         }
         return default(U);
      }

      #region IValueSpec implementation 

      public virtual T GetDataValue(ICommContext context)
      {
         return GetListData(context);
      }

      /// <summary>
      /// Uses only the first element that GetData returns, and only if that element is a T.
      /// Anything else gives default(T).
      /// </summary>
      public virtual T GetListData(ICommContext context)
      {
         T results = default(T);

         List<ICommBase> children = GetData(context);
         if (children.Count > 0 && children[0] is T) { return (T)children[0]; }
         return results;
      }

      #endregion


      /// <summary>
      /// Holds the FullType of each atom in the item last shown. refreshInputs compares it with the
      /// next item to choose between rebuilding the inputs and only re-pointing them.
      /// </summary>
      protected List<string> m_inputTypeList;

      /// <summary>
      /// Shows the item at index in the edit group, or hides the group for a negative index. If the
      /// item's atom types match the last shown item, the existing inputs keep their controls and
      /// only get new data paths. Otherwise the old inputs are closed out and removed, and one new
      /// input is created per atom. For example, moving from a (text, integer) item to another
      /// (text, integer) item re-points the inputs, while moving to a (text, boolean) item rebuilds
      /// them.
      /// </summary>
      protected virtual void refreshInputs(IViewSpec parent, int index, ICommContext context)
      {
         if (index < 0)
         {
            parent.Label = "";
            parent.Visible = false;
            return;
         }
         parent.Visible = true;
         List<IViewSpec> children = parent.GetCommChildren<IViewSpec>(false); // order may matter
         List<IViewSpec> inputViews = new List<IViewSpec>();
         List<string> inputViewTypes = new List<string>(); // for quick compare
         int displayNameIndex = 1;
         foreach (IViewSpec child in children)
         {
            // Grid cell info children are skipped, so inputViews lines up with the item's atoms in
            // order.
            if (child is GridCellViewSpec) { continue; }
            child.Label = m_colFieldsDisplayNames[displayNameIndex++];
            inputViews.Add(child);
            inputViewTypes.Add(child.FullType);
         }
         T list = GetListData(context);
         if (list == null) { return; }
         U item = default(U);
         // An index past the end leaves the group visible with whatever inputs it already shows.
         if (list.Count <= index) { return; }
         item = (U)list[index];
         List<string> currentInputViewTypes = new List<string>();
         foreach (IAtomComm child in item) { currentInputViewTypes.Add(child.FullType); }
         if (m_inputTypeList == null || !ArrayUtilities.IsEqualTo(m_inputTypeList, currentInputViewTypes))
         {
            foreach (IViewSpec child in inputViews)
            {
               child.PrepareForCloseOut(context);
               child.CloseOut(context);
               child.RemoveFromParent();
            }
            parent.InitializeControl(context, true);
            List<IViewSpec> inputs = new List<IViewSpec>();
            int n = 1;
            foreach (IAtomComm child in item)
            {
               IViewSpec vs = parent.AddChildViewSpec(child, true);
               // BuddyId routes edits in this input to the input branch of HandleCommandEvent.
               // DataPath is set relative to the last GUID in the atom's path.
               vs.BuddyId = GUID;
               vs.Label=m_colFieldsDisplayNames[n++];
               vs.DataPath = new GuidPath(child).GetPathFromLastGuid();
               inputs.Add(vs);
            }
            // Each phase runs over all new inputs before the next phase starts.
            foreach (IViewSpec child in inputs) { child.BuildSpec(context, true); }
            foreach (IViewSpec child in inputs) { child.InitializeSpec(context, true); }
            foreach (IViewSpec child in inputs) { child.UpdateSpec(context, true); }
            foreach (IViewSpec child in inputs) { child.Rebuild(context, true); }
            foreach (IViewSpec child in inputs) { child.InitializeControl(context, true); }
         }
         else
         {
            int n = 0;
            foreach (IAtomComm child in item)
            {
               // Pairs views and atoms by position, because the type lists matched in order.
               inputViews[n++].DataPath = new GuidPath(child).GetPathFromLastGuid();
            }
         }
         m_inputTypeList=currentInputViewTypes;
         parent.Label=item.Name;
         parent.Reset(context, true);  // NOTE: Changed this back because it was mucking up other stuff like; timeplot splitter distance and mouse under control when resizing.
         parent.RefreshValues(context, true);
         // resume inputs if suspended
         bool resumed = false;
         List<IViewSpec> supended = new List<IViewSpec>();
         // If the group is suspended, it and any suspended ancestors are resumed for the layout.
         // They are suspended again afterward, which restores the state they had.
         if (parent.IsSuspended(context))
         {
            resumed = true;
            parent.ResumeGuiUpdates(context);
            List<IContainerComm> pathToTop = parent.GetParents();
            for (int n = 0; n < pathToTop.Count; n++)
            {
               if (pathToTop[n] is IViewSpec)
               {

                  if ((pathToTop[n] as IViewSpec).IsSuspended(context))
                  {
                     (pathToTop[n] as IViewSpec).ResumeGuiUpdates(context);
                     supended.Add(pathToTop[n] as IViewSpec);
                  }
               }
            }
         }
         parent.PerformLayout(context, true);
         if (resumed)
         {
            parent.SuspendGuiUpdates(context);
            for (int n = 0; n < supended.Count; n++)
            {
               supended[n].SuspendGuiUpdates(context);
            }
         }
         supended.Clear();
      }

      #region layouts

      /// <summary>
      /// Lays out a three-column, two-row grid with the item table at row 0 column 0, the buttons
      /// at column 1 and the description at column 2. The edit group spans all three columns of row
      /// 1. Each view's GridCellViewSpec child gives its cell. The top row is fixed at 200, and
      /// base.buildSpec runs last, after all children are added.
      /// </summary>
      protected override void buildSpec(ICommContext context)
      {
         GridLayoutViewSpec vmain = m_group = new GridLayoutViewSpec();
         vmain.Name="ListManager";
         vmain.NumCols=3;
         vmain.NumRows=2;
         Add(vmain);

			float leftColumnSize = (float)(43.0);
			float buttonsColumnSize = (float)(80.0);
			// This evaluates to 35. With a GridWidth of, say, 30, the left column becomes a 30
			// percent column and the description size becomes 100.
			float descriptionColumnSize = (float)(65.0 - 30.0);

			if (GridWidth > 0)
			{
				leftColumnSize = GridWidth;
				descriptionColumnSize = (float)(100.0);
			}

         ColumnViewSpec vcol1 = new ColumnViewSpec();
         vcol1.Name="LeftColumn";
         vcol1.ColumnType= (GridWidth > 0 ? ColumnSizeType.Percent : ColumnSizeType.Fill);
         vcol1.ColumnSize=leftColumnSize; // percent
         vmain.Add(vcol1);
         ColumnViewSpec vcol2 = new ColumnViewSpec();
         vcol2.Name="ButtonsColumn";
         vcol2.ColumnType=ColumnSizeType.Percent;
         vcol2.ColumnSize=buttonsColumnSize; // percent
         vmain.Add(vcol2);
         ColumnViewSpec vcol3 = new ColumnViewSpec();
         vcol3.Name="DescriptionColumn";
         vcol3.ColumnType= ColumnSizeType.Fill;
         vcol3.ColumnSize=descriptionColumnSize; // percent
         vmain.Add(vcol3);
			RowViewSpec vrow1 = new RowViewSpec();
         vrow1.Name="TopRow";
         vrow1.RowType = RowSizeType.Absolute;
         vrow1.RowSize=200;
         vmain.Add(vrow1);
         RowViewSpec vrow2 = new RowViewSpec();
         vrow2.Name="BottomRow";
         vmain.Add(vrow2);

         m_lineItems = new TableViewSpec();
         m_lineItems.Name="Items";
			m_lineItems.ShowLineNumbers = ShowLineNumbers;
         m_lineItems.BuddyId=GUID;
         m_lineItems.CanSort=false;
         vmain.Add(m_lineItems);

         // Must come after m_lineItems is created, since it clears and refills that table.
         updateTableViewSpec(context);

         VerticalLayoutViewSpec vline = new VerticalLayoutViewSpec();
         vline.Name="ButtonLayout";
         vmain.Add(vline);

         GridCellViewSpec info = new GridCellViewSpec();
         info.Name="ButtonsCellInfo";
         info.Row=0;
         info.Column=1;
         vline.Add(info);
         buildButtons(vline, context);

         m_descLayout = new PanelViewSpec();
         m_descLayout.Name="DescriptionLayout";
         vmain.Add(m_descLayout);

         if (m_desc != null) { m_descLayout.Add(m_desc); }
         GridCellViewSpec info2 = new GridCellViewSpec();
         info2.Name="DescriptionCellInfo";
         info2.Row=0;
         info2.Column=2;
         m_descLayout.Add(info2);

         m_lineGroup= new LineGroupViewSpec();
         m_lineGroup.Name="Edits";
         m_lineGroup.Label="";
			m_lineGroup.ShowBorder = true;
         vmain.Add(m_lineGroup);
         GridCellViewSpec info3 = new GridCellViewSpec();
         info3.Name="EditsCellInfo";
         info3.Row=1;
         info3.Column=0;
			info3.ColumnSpan = 3;
         m_lineGroup.Add(info3);

         base.buildSpec(context);
      }

      /// <summary>
      /// ClearAll removes the cell info as well, so it is added again first. Then one Fill column
      /// is added per field, labelled from the display name at the same index.
      /// </summary>
      private void updateTableViewSpec(ICommContext context)
      {
         m_lineItems.ClearAll();
         GridCellViewSpec info0 = new GridCellViewSpec();
         info0.Name="ListCellInfo";
         info0.Row=0;
         info0.Column=0;
         m_lineItems.Add(info0);
         for (int n = 0; n < m_colFields.Count; n++)
         {
            ColumnViewSpec vcol = new ColumnViewSpec();
            vcol.Name=m_colFields[n];
            vcol.Label=(m_colFieldsDisplayNames[n]);
            vcol.ColumnType=ColumnSizeType.Fill;
            m_lineItems.Add(vcol);
         }
      }

      /// <summary>
      /// Checks four sources in order: this spec's buttons, clicks in the item table, other views
      /// whose BuddyId is this GUID (the inputs), and anything else, which goes to the base class.
      /// </summary>
      public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
      {
         if (sender is ButtonViewSpec && (sender as ButtonViewSpec).BuddyId == GUID)
         {
            if (args.CommandName != "Pressed") { return; }
            T list = GetListData(args.Context);
            // This lookup throws if SelectedId is not a key in m_selMap. Reset enables the buttons
            // only when it finds a selection.
            int n = m_selMap[SelectedId];
            if (sender.Name=="Insert")
            {
               int m = list.RawList.Count;
               // Inserts a copy made by Duplicate right after the selected row and selects it by
               // the copy's name. No ApplyValues runs on this path.
               U item = (U)list[n].Duplicate(list[n].Name);
               list.Insert(list[n].Name, n + 1, item);
               SelectedId=m_lineItems.SelectedId=item.Name;
        FireValueChanged(true);
            }
            else if (sender.Name=="Remove")
            {
               // After removal the previous row is selected, so removing row 2 selects row 1 and
               // removing row 0 selects the new row 0. An emptied list keeps the old SelectedId.
               list.Remove(list[n]);
               if (list.Count > 0)
               {
                  SelectedId = m_lineItems.SelectedId = list[n>0 ? n-1 : 0].Name;
               }
               ApplyValues(args.Context, true);
               FireValueChanged(true);
            }
         }
         else if (sender == m_lineItems)
         {    
            if (args.CommandName=="MouseAction")
            {
               MouseActions mouse = (MouseActions)args.Data["MouseType"];
               // Only a left or right button release on a different row changes the selection, so
               // clicking the selected row again fires nothing.
               if (SelectedId != m_lineItems.SelectedId &&( mouse == MouseActions.LeftRelease || mouse == MouseActions.RightRelease))
               {
                  SelectedId = m_lineItems.SelectedId;
                  FireSelected(true);
               }
            }            
         }
         else if (sender is IViewSpec && (sender as IViewSpec).BuddyId == GUID)
         {
            // Edits come from the inputs created in refreshInputs. The input writes its own value,
            // and then ValueChanged is raised.
            string id = SelectedId;
            string name = sender.Name;
            (sender as IViewSpec).ApplyValues(args.Context, true);
            FireValueChanged(true);
            return;
         }
         else
         {
            base.HandleCommandEvent(sender, args);
         }
      }

      public override void InitializeSpec(ICommContext context, bool recurse = false)
      {
         base.InitializeSpec(context, recurse);
      }

      protected void redoInputs(ICommContext context)
      {
         // A missing or unknown SelectedId gives -1, which hides the edit group.
         int n = (string.IsNullOrEmpty(SelectedId) || !m_selMap.ContainsKey(SelectedId)) ? -1 : m_selMap[SelectedId];
         refreshInputs(m_lineGroup, n, context);
      }

      public override void Reset(ICommContext context, bool recurse)
      {
         int n = -1;
         if (m_selMap.Count > 0 && SelectedId != null && m_selMap.ContainsKey(SelectedId))
         {
            n = string.IsNullOrEmpty(SelectedId) ? -1 : m_selMap[SelectedId];
         }
         T list = GetListData(context);
         if (list !=  null)
         {
            int m = list.RawList.Count;
            // Remove is enabled only with a selection and more than three raw entries, so with
            // exactly three it stays off. Insert needs only a selection.
            m_buttons["Remove"].Enabled = n >= 0 && m > 3;
            m_buttons["Insert"].Enabled = n >= 0;
				if ((m_lineItems != null) && (m_lineItems.ControlProxy is ITable))
				{
					// Pushes the spec's selection into the table and then on to its control.
					if (!string.IsNullOrEmpty(SelectedId)) { m_lineItems.SelectedId = SelectedId; }
               if (!string.IsNullOrEmpty(m_lineItems.SelectedId)) { m_lineItems.ControlProxy.SelectedId = m_lineItems.SelectedId; } 
            }
         }
         base.Reset(context, recurse);
      }

      /// <summary>
      /// Builds the row data from the current list. For items whose first fields hold "a" and "b",
      /// rows 0 and 1 are written and m_selMap becomes {a:0, b:1}. The table control is unfrozen
      /// only while SetRowData runs. Then child values refresh, the edit inputs follow the
      /// selection, and the selection is pushed back to the table.
      /// </summary>
      public override void RefreshValues(ICommContext context, bool recurse)
      {
         if (m_lineItems != null && m_lineItems.ControlProxy is ITable)
         {
            // Makes this spec the current node before GetData reads the data.
            context.CurrentNode = this;
            List<ICommBase> resourceList = GetData(context);
            if (resourceList.Count > 0 && resourceList[0] is T)
            {
               List<List<object>> dict = new List<List<object>>();
               m_selMap.Clear();
               foreach (U resourceSet in (T)resourceList[0])
               {
                  List<object> row = new List<object>();
                  for (int n = 0; n < m_colFields.Count; n++)
                  {
                     row.Add((resourceSet.GetPropertyOrAtomValue(m_colFields[n])));
                  }
                  // The key is read with the extra true argument and cast to string, so the first
                  // field must yield a string.
                  m_selMap[(string)resourceSet.GetPropertyOrAtomValue(m_colFields[0], true)] = dict.Count;
                  dict.Add(row);
               }
               (m_lineItems.ControlProxy as ITable).DataIsFrozen = false;
               (m_lineItems.ControlProxy as ITable).SetRowData(dict);
               (m_lineItems.ControlProxy as ITable).DataIsFrozen = true;
            }
         }
         base.RefreshValues(context, true);
         redoInputs(context);
         if (!string.IsNullOrEmpty(SelectedId)) { m_lineItems.SelectedId = SelectedId; }
         if (!string.IsNullOrEmpty(m_lineItems.SelectedId)) { m_lineItems.ControlProxy.SelectedId = m_lineItems.SelectedId; } 
      }

      #endregion

      /// <summary>
      /// Writes nothing itself, because the input views apply their own values in
      /// HandleCommandEvent.
      /// </summary>
      protected override void applyValues(ICommContext context)
      {
      }

      /// <summary>
      /// The second event argument is this GUID, followed by "," and BuddyId when one is set, for
      /// example "g1,g2". The payload carries the proxy's string value when the proxy is an IValue.
      /// </summary>
      public virtual void FireValueChanged(bool fireEvent)
      {
         Dictionary<string, object> data = new Dictionary<string, object>();
         if (ControlProxy is IValue)
         {
            data["ValueChanged"] = (ControlProxy as IValue).StringValue;
         }
         string s = GUID;
         if (!string.IsNullOrEmpty(BuddyId)) { s +=(","+BuddyId); }
         CommandEventArgs args = new CommandEventArgs("ValueChanged", s, CurrentContext, data);
			FireEvent(args, fireEvent);
      }

      #region IValueSpec implementation 

      public IValue<T> GetValueTProxy(ICommContext context)
      {
         return null;
      }

      public IValue GetValueProxy(ICommContext context)
      {
         return null;
      }

      #endregion

   }

}
