using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Data;
using System.Globalization;
using System.IO;
using System.Xml;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Forms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Extensions;
using System.Linq;


namespace Welvoro.Comm.Gui.UserControls
{
	/// <summary>
	/// Interop Debugger 
	/// </summary>
	public partial class DebugViewControl : UserControl
	{
		#region Environment SECTION

		// Add new environment variable
		private void m_addEnvironmentVarBtn_Click(object sender, System.EventArgs e)
		{
			string Scope = (string)m_envTypeCmb.SelectedItem;
			string Name = m_envNameTxt.Text;
			string Value = m_envValueTxt.Text;

			// Setting an empty value later in this file removes a variable rather than storing a
			// blank. Machine and User scopes persist beyond this process, while Process scope
			// affects only this one.
			System.Environment.SetEnvironmentVariable(Name, Value, Enum<EnvironmentVariableTarget>.Parse(Scope, false, true));
			
			m_envNameTxt.Text = "";
			m_envValueTxt.Text = "";

			// update environment grid
			RefreshEnvironmentVariables();
		}

		// Save old value before editing
		private void m_environmentGrid_CellBeginEdit(object sender, DataGridViewCellCancelEventArgs e)
		{

			// store the original value before the edit
			m_originalValue = (string)m_environmentGrid.Rows[e.RowIndex].Cells[e.ColumnIndex].Value;
		}

		// Detect when any cell value is edited for MapPanel
		private void m_environmentGrid_CellEndEdit(object sender, DataGridViewCellEventArgs e)
		{
			string Scope = (string)m_environmentGrid.Rows[e.RowIndex].Cells[0].Value;

			// When editing name value
			object Name = m_environmentGrid.Rows[e.RowIndex].Cells[1].Value;
			object Value = m_environmentGrid.Rows[e.RowIndex].Cells[2].Value;
			if (e.ColumnIndex == 1 )
			{
				// A rename is applied as delete-old-then-set-new. The old name is removed when the
				// name cell was cleared or differs from the value captured in CellBeginEdit, and
				// the new name is then written by the block below.
				if ( (Name == null) || (m_originalValue != (string) Name) )
				{

					// remove old env variable showing in grid
					System.Environment.SetEnvironmentVariable(m_originalValue, "", Enum<EnvironmentVariableTarget>.Parse(Scope, false, true));
					// refresh all env variables grid..we need to see new undeleted env variable
					RefreshEnvironmentVariables();
				}
			}

			// if only value changed, do not remove the old variable
			if (Name != null && Name.GetType() != typeof(DBNull))
			{
				// An empty or DBNull value removes the variable. The grid is refreshed so the
				// deleted row disappears; a non-empty value only overwrites and needs no refresh.
				if (Value.GetType() == typeof(DBNull) || (String.IsNullOrEmpty((string) Value) == true) )
				{
					System.Environment.SetEnvironmentVariable((string) Name, "", Enum<EnvironmentVariableTarget>.Parse(Scope, false, true));
					RefreshEnvironmentVariables();
				}
				else
				{
					System.Environment.SetEnvironmentVariable((string) Name, (string) Value, Enum<EnvironmentVariableTarget>.Parse(Scope, false, true));
				}
			}
		}



		#endregion

		#region Context SECTION
		/// <summary>
		/// Refreshes the entire context panel
		/// </summary>
		public void RefreshContextPanel()
		{
			m_contextNameCmb.Items.Clear();
			m_contextNameCmb.Items.AddRange( m_contextList.Keys.ToArray<string>() );
			// This assumes the context map holds at least one name. On an empty list, setting
			// index 0 throws ArgumentOutOfRangeException.
			m_contextNameCmb.SelectedIndex = 0;

			RefreshContextGrid();
		}

		/// <summary>
		/// Refreshes the context grid list of context values
		/// </summary>
		public void RefreshContextGrid()
		{
			DataTable table = m_eventData.Tables["ContextData"];

			// The table is cleared before the selection checks, so a missing selection or context
			// leaves an empty grid rather than stale rows.
			table.Clear();

			// get currently selected context
			if(m_contextNameCmb.SelectedItem == null)
				return;

			ICommContext context = getSelectedContext();
			if(context == null)
				return;
			
			foreach( string key in context.GetNames() )
			{
				bool isObject = context.IsObject(key);
				string type = isObject ? "Object" : "Data";

				string value = string.Empty;
				if(isObject == false)
				{
					value = context.GetDataItem(key).ToString();
				}
				else
				{
					// Object items are shown as a path from their last guid. saveContext turns
					// this text back into an object through SearchManager.GetGuidById.
					value = new GuidPath(context.GetObject(key)).GetPathFromLastGuid();
				}

				table.Rows.Add(new object[] { type, key, value});
			}
		}

		private void m_contextNameCmb_SelectedIndexChanged(object sender, EventArgs e)
		{
			RefreshContextGrid();
		}

		private void m_addContextBtn_Click(object sender, EventArgs e)
		{
			// get name and data from dialog
			CreateContext dlg = new CreateContext();
			if(dlg.ShowDialog() != DialogResult.OK)
				return;

			string contextName = (string)m_contextNameCmb.SelectedItem;

			ICommContext context = getSelectedContext();
			if(context != null)
			{
				if(dlg.IsObject())
				{
					context.AddObjectItem(dlg.GetName(), dlg.GetObject());
				}
				else
				{
					context.AddDataItem(dlg.GetName(), dlg.GetValue());
				}
			}

			RefreshContextGrid();
		}

		private void m_removeContextBtn_Click(object sender, EventArgs e)
		{
			int count = m_contextGrid.SelectedRows.Count;
			if(count <= 0)
				return;

			string contextName = (string)m_contextNameCmb.SelectedItem;

			ICommContext context = getSelectedContext();
			if(context != null)
			{

				// All selected rows are processed before the grid is refreshed, so the
				// SelectedRows indexes stay valid throughout the loop.
				for(int r = 0; r < count; r++)
				{
					string key = (string)m_contextGrid.SelectedRows[r].Cells[1].Value;
										
					if((string)m_contextGrid.SelectedRows[r].Cells[0].Value == "Object")
					{
						context.RemoveObjectItem(key);
					} 
					else
					{
						context.RemoveDataItem(key);
					}
				}
			}

			RefreshContextGrid();
		}

		private void m_setCurrentBtn_Click(object sender, EventArgs e)
		{
			if(m_selectedComm is IDocumentComm)
			{
				string contextName = (string)m_contextNameCmb.SelectedItem;

				// save the current values and then load this new context and refresh display
				saveContext();

				ICommContext context = getSelectedContext();
				if(context != null)
				{
					ApplicationManager.Instance.CurrentApplication.Session.CurrentContext = context;
				}
				RefreshContextPanel();
			}
		}

		#endregion

		#region Interface Methods

		/// <summary>
		/// Gets the list of named contexts
		/// </summary>
		/// <returns></returns>
		public List<string> GetContextList()
		{
			// This returns a new list, so callers cannot change the set of context names through
			// it.
			return m_contextList.Keys.ToArray<string>().ToList();
		}
		/// <summary>
		/// Gets a named context from debug panel's context list
		/// </summary>
		/// <param name="context"></param>
		/// <returns></returns>
		public ICommContext GetSavedContext(string context)
		{
			return m_contextList[context];
		}

		/// <summary>
		/// Gets the complete map of saved contexts
		/// </summary>
		/// <returns></returns>
		public Dictionary<string, ICommContext> GetSavedContextMap()
		{
			// This returns the live map, so changes made by callers are seen by this panel and by
			// the method-args dialog.
			return m_contextList;
		}

		/// <summary>
		/// Gets the context that is selected in context combo box and refreshes it
		/// </summary>
		/// <returns></returns>
		private ICommContext getSelectedContext()
		{
			string contextName = (string)m_contextNameCmb.SelectedItem;

			// get context
			ICommContext context = m_contextList[contextName];

			// if no context was created, populate it with Current
			if(contextName == "Current" && context == null)
			{
				// someone is asking for Current context but we don't have it yet
				// create new context and populate it
				UpdateCurrentContext();
				// UpdateCurrentContext is expected to store a context under "Current". If it does
				// not, this still returns null.
				context = m_contextList[contextName];
			}

			return context;
		}

		private void saveContext()
		{
			// get the selected context object
			ICommContext context = getSelectedContext();
			if(context == null)
				return;

			// have to save only selected rows because others will become stale automatically in context
			int count = m_contextGrid.SelectedRows.Count;
			if(count <= 0)
				return;

			for(int r = 0; r < count; r++)
			{
				string key = (string)m_contextGrid.SelectedRows[r].Cells[1].Value;
										
				if((string)m_contextGrid.SelectedRows[r].Cells[0].Value == "Object")
				{
					// Column 2 holds the object's path text, resolved back to the object within
					// the selected context.
					IGuidComm commObject = SearchManager.Instance.GetGuidById<IGuidComm>(
						(string)m_contextGrid.SelectedRows[r].Cells[2].Value, context);

					// update the context item
					context.AddObjectItem(key, commObject);
				} 
				else
				{
					// update the context item
					context.AddDataItem(key, (string)m_contextGrid.SelectedRows[r].Cells[2].Value);
				}

			}
		}

		private void m_applyContext_Click(object sender, EventArgs e)
		{
			saveContext();
			RefreshContextGrid();
		}
		#endregion

		#region Tree SECTION
				
		public virtual void RefreshSideTrees()
		{
			refreshSideTree();
		}

		/// <summary>
		/// Only refresh all sides we currently have in tree
		/// </summary>
		private void refreshSideTree()
		{
			m_treesTree.BeginUpdate();
			m_treesTree.Nodes.Clear();

			// get current document
			IDocumentComm doc = null;
			if(m_selectedComm is IDocumentComm)
			{
				doc = (IDocumentComm)m_selectedComm;
			}
			else
			{
				doc = m_selectedComm.GetCommParent<IDocumentComm>();
			}

			// This assumes the selected item is a document or has a document parent. A null
			// document throws here.
			IApplicationComm app = doc.CurrentContext.CurrentApplication;

			// Get all the sideHeirarchy objects registered
			var sideRootList = SearchManager.Instance.GetSideHierarchies<ISideHierarchy>(doc, doc.CurrentContext);
			// Each key pairs a side tag (First) with the hierarchy root (Second). The same tag is
			// passed down to every child in populateTree.
			foreach(CBPair<string, ISideHierarchy> sideRoot in sideRootList.Keys)
			{
				// add side page
				TreeNode sideNode = new TreeNode(sideRoot.Second.Name + "<" + sideRoot.Second.Type + ", " + sideRoot.First + ">");

				// populate side page
				populateTree(sideRoot, sideNode.Nodes);
				sideNode.Tag = sideRoot;
				m_treesTree.Nodes.Add(sideNode);
			}

			m_treesTree.EndUpdate();
		}

		/// <summary>
		/// Create tree for all items in side iteratively
		/// </summary>
		/// <param name="pair"></param>
		/// <param name="nodes"></param>
		private void populateTree(CBPair<string, ISideHierarchy> pair, TreeNodeCollection nodes)
		{
			ISideHierarchy side = pair.Second;
			string sideTag = pair.First;

			Dictionary<string, CBPair<System.Reflection.PropertyInfo, System.Reflection.PropertyInfo>> propMap = 
				SearchManager.Instance.GetSideProperties(side.GetType());
		
			// get all children tagged under this parent
			List<string> children = SearchManager.Instance.GetChildrenSideHierarchy<ISideHierarchy>(
				propMap, side, sideTag);

			// for all des items
			foreach(string childId in children)
			{
				// Children are resolved against the application's current context, not the
				// document's context used in refreshSideTree. An id that does not resolve is
				// skipped along with its subtree.
				ISideHierarchy des = SearchManager.Instance.GetGuidById<ISideHierarchy>(childId, ApplicationManager.Instance.CurrentApplication.CurrentContext);
				if(des != null)
				{
					// create node for des
					TreeNode childNode = new TreeNode(des.Name + "<" + des.Type + ", " + sideTag + ">");
					childNode.Tag = des;
					nodes.Add(childNode);

					// and populate it with children

					CBPair<string, ISideHierarchy> childPair = 
						new CBPair<string, ISideHierarchy>(sideTag, des);
					// The recursion goes one level deeper for each level of the side hierarchy.
					populateTree(childPair, childNode.Nodes);
				}
			}
		}                
		
		/// <summary>
		/// Refresh left side tree
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void m_treesRefreshBtn_Click(object sender, EventArgs e)
		{
			RefreshSideTrees();
		}
        
		/// <summary>
		/// Track selected node in the left side tree
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="e"></param>
		private void m_treesTree_AfterSelect(object sender, TreeViewEventArgs e)
		{
		}		
        
		#endregion
		private void commTreeCtrl1_PreMethodArgsDialogOpen(object sender, MethodArgsPicker obj)
		{
			// The args dialog is given the same named contexts so that method arguments can refer
			// to them.
			obj.ContextMap = m_contextList;
		}
		
		private void m_startStopEventsBtn_Click(object sender, EventArgs e)
		{
			// This only flips the flag; event rows are added elsewhere while it is true.
			m_isCapturingEvents = !m_isCapturingEvents;

			if(m_isCapturingEvents)
			{
				m_startStopEventsBtn.Text = "Stop";
			}
			else
			{
				m_startStopEventsBtn.Text = "Start";
			}
		}

		private void m_clearAllEventsBtn_Click(object sender, EventArgs e)
		{
			m_eventData.Tables["EventData"].Clear();
		}

		///////////////////// LOG TAB

		private void m_searchGrid_DoubleClick(object sender, EventArgs e)
		{
			DataGridView grid = (DataGridView)sender;

			DataGridViewSelectedRowCollection rows = grid.SelectedRows;
			if(rows.Count > 0)
			{
				commTreeCtrl1.RefreshTree();
				
				if(m_searchMap.ContainsKey(rows[0].Cells[0].Value.ToString()))
				{
					commTreeCtrl1.SetSelectedComm(m_searchMap[rows[0].Cells[0].Value.ToString()]);
					commTreeCtrl1.ColorSelectedNode(System.Drawing.Color.LightGray);
				}

			}
		}


		/// <summary>
		/// Reads the selected item when a search is requested
		/// </summary>
		/// <param name="sender"></param>
		/// <param name="search"></param>
		void commTreeCtrl1_SearchWanted(object sender, string search)
		{
			ICommBase comm = commTreeCtrl1.GetSelectedComm();
		}


		private void m_goBtn_Click(object sender, EventArgs e)
		{
			string searchPath = m_pathSearchTxt.Text;
			ICommContext context = getSelectedContext();

			// This assumes the first control on the active tab is a DataGridView. When its Tag is
			// set, the Tag names the DataTable that receives the results instead of "SearchTable".
			DataGridView dataGrid = (DataGridView)m_searchResultTabs.SelectedTab.Controls[0];
			DataTable dataResult = m_searchData.Tables["SearchTable"];
			if(dataGrid.Tag != null)
			{
				dataResult = m_searchData.Tables[(string)dataGrid.Tag];
			}

			List<ICommBase> searchResults = Welvoro.Comm.Atoms.PathComm.FindObjects(searchPath, context);
            
			foreach(ICommBase comm in searchResults)
			{
				GuidPath gp = new GuidPath(comm);
								
				string valueText = string.Empty;
				int count = 0;
				if(comm is IAtomComm)
				{
					valueText = ((IAtomComm)comm).ValueAsString();
				}
				else if(comm is IContainerComm)
				{
					count = ((IContainerComm)comm).Count;
				}

				// Non-atom results, and atoms whose value string is empty, fall back to ToString
				// so the value column is never blank.
				if(string.IsNullOrEmpty(valueText))
					valueText = comm.ToString();

				dataResult.Rows.Add(new object[] { 
														 gp.GetPathFromLastGuid(), 
														 comm.Name,
														 count, 
														 "",
														 comm.Type,
														 valueText });
				// Results with the same path overwrite earlier map entries, so the last one found
				// wins on double-click.
				m_searchMap[gp.GetPathFromLastGuid()] = comm;
			}
		}


		private void m_refreshLogBtn_Click(object sender, EventArgs e)
		{
			// This guard prevents log reads during control setup, when the radio buttons fire
			// CheckedChanged before the panel is ready.
			if(m_isLayoutComplete == true)
			{
				RefreshLogView();
			}
		}

		public void RefreshLogView()
		{
			// The application comes from the selected context, but the log text is read for the
			// session's current context.
			IApplicationComm app = getSelectedContext().CurrentApplication;
			if(m_showEventLogRadio.Checked == true)
			{
				m_logTextBox.Text = app.GetEventOutput(app.Session.CurrentContext);
				m_logPathText.Text = app.GetEventLogPath(app.Session.CurrentContext);
			}
			else
			{
				m_logTextBox.Text = app.GetDebugOutput(app.Session.CurrentContext);
				m_logPathText.Text = app.GetDebugLogPath(app.Session.CurrentContext);
			}
		}

		private void m_showEventLogRadio_CheckedChanged(object sender, EventArgs e)
		{
			if(m_isLayoutComplete == true)
			{
				RefreshLogView();
			}
		}

		private void m_showDebugLog_CheckedChanged(object sender, EventArgs e)
		{
			if(m_isLayoutComplete == true)
			{
				RefreshLogView();
			}
		}

		#region Units Tab

		/// <summary>
		/// Rebuilds the Units tab
		/// </summary>
		public void RebuildUnitsTab()
		{
			// try to get UnitsConversions.xml
			Stream stream = m_selectedApplication.GetResource("UnitsConversions.xml");

			// build a tree of the xml data
			if(stream != null)
			{
				XmlDocument doc = new XmlDocument();
				// Load throws XmlException on malformed XML, and the tab is then left unchanged.
				doc.Load(stream);

				// Save the current unit conversions document
				m_curUnitsDoc = doc;

				// Clear the existing controls
				if(m_unitsControls == null)
				{
					m_unitsControls = new Dictionary<string, Control>();
				}
				else
				{
					m_unitsControls.Clear();
				}

				// Create a new set of controls
				RefreshUnitsTab();
			}
		}

		/// <summary>
		/// Refreshes the Units tree from the main tree
		/// </summary>
		public void RefreshUnitsTree()
		{
			// don't refresh in case we did not initialize tree
			if(m_unitsRootNode == null)
				return;

			// Filtering works on a clone so the master tree stays complete. Each change to the
			// filter prunes a fresh copy, which lets categories be checked back in.
			TreeNode unitsRootNode = (TreeNode)m_unitsRootNode.Clone();
				
			m_unitsTree.BeginUpdate();
			m_unitsTree.Nodes.Clear();

			List<string> catsToUse = new List<string>();
			foreach(Control c in m_unitsFilterGroup.Controls)
			{
				if(c is CheckBox && ((CheckBox)c).Checked == true)
				{
					catsToUse.Add(c.Text);
				}
			}

			// With no boxes checked, cats is empty, pruneUnitsTree removes nothing, and the whole
			// tree is shown.
			pruneUnitsTree(unitsRootNode, catsToUse);
			
			m_unitsTree.Nodes.Add( unitsRootNode );
			m_unitsTree.EndUpdate();
		}

		/// <summary>
		/// Removes items from the tree based on selected categories
		/// </summary>
		/// <param name="tree"></param>
		/// <param name="cats"></param>
		private void pruneUnitsTree(TreeNode tree, List<string> cats)
		{
			List<TreeNode> removeNodes = new List<TreeNode>();

			// Nodes are only collected during the loop and removed afterwards, because a
			// TreeNodeCollection cannot change while it is enumerated.
			foreach(TreeNode childNode in tree.Nodes)
			{
				// Template nodes are always kept: nodes starting with "#" or "Add ", and direct
				// children of an "Add " node. They are still recursed into below.
				if(string.IsNullOrEmpty(childNode.Text) == true || 
				   childNode.Text.StartsWith("#") == true || 
				   childNode.Text.StartsWith("Add ") == true || 
				   (childNode.Parent != null && 
				    childNode.Parent.Text.StartsWith("Add ") == true))
				{
					// don't remove these nodes
				}
				else
				{
					if(childNode.Tag != null)
					{
						// Show all nodes that have no "Categories"
						// Currently Systems have category
						XmlNode xmlNode = (XmlNode)childNode.Tag;
						List<string> originalCats = new List<string>();

						bool hasCategories = true;
						if(xmlNode.Name == "System" && xmlNode.ParentNode.Name == "Systems")
						{
							// Systems, quantities, conversion groups and conversions must carry a
							// Categories attribute; if it is missing, .Value throws
							// NullReferenceException.
							originalCats.AddRange(StringUtilities.SplitByComma(xmlNode.Attributes["Categories"].Value));
						}
						else if(childNode.Parent != null && childNode.Parent.Text == "Quantities")
						{
							originalCats.AddRange(StringUtilities.SplitByComma(xmlNode.Attributes["Categories"].Value));
						}
						else if(xmlNode.Name == "ConversionGroup")
						{
							originalCats.AddRange(StringUtilities.SplitByComma(xmlNode.Attributes["Categories"].Value));
						}
						else if(xmlNode.Name == "Conversion")
						{
							originalCats.AddRange(StringUtilities.SplitByComma(xmlNode.Attributes["Categories"].Value));
						}
						else
						{
							hasCategories = false;
						}

						// A node is kept if any one of its categories is checked. For example,
						// Categories "A,B" with only "B" checked keeps the node; with only "C"
						// checked it is removed.
						if(hasCategories == true && originalCats.Count > 0 && cats.Count > 0)
						{
							bool foundMatch = false;
							foreach(string c in originalCats)
							{
								if(cats.Contains(c) == true)
								{
									foundMatch = true;
									break;
								}
							}
							if(foundMatch == false)
							{
								removeNodes.Add(childNode);
								// Continuing skips recursion, because the whole subtree goes with
								// the removed node.
								continue;
							}
						}
						else if(hasCategories == true && originalCats.Count == 0 && cats.Count > 0)
						{
							// there are no categories and user wants to filter..so remove it
							removeNodes.Add(childNode);
							continue;
						}
					}
				}

				// recursively check child nodes
				pruneUnitsTree(childNode, cats);
			}

			if(removeNodes.Count > 0)
			{
				foreach(TreeNode r in removeNodes)
				{
					// Each removed node is a direct child of tree, so Parent is that node and is
					// not null here.
					r.Parent.Nodes.Remove(r);
				}
			}
		}
		
		/// <summary>
		/// Creates the Units tab dynamically
		/// </summary>
		public void RefreshUnitsTab()
		{
			// Reset test controls
			UpdateUnitsTest();

			// Disable button until needed
			m_removeUnitItem.Enabled = false;
			
			// Clear unit root node
			m_unitsRootNode = null;

			// The names collected here become the filter checkboxes built at the end of this
			// method.
			List<string> newCats = new List<string>();

			// Nothing to show without a units document
			if(m_curUnitsDoc == null)
			{
				return;
			}

			//////////////////////////////////////////////////////////////////
			////////////////////// BUILD THE UNITS TREES /////////////////////
			//////////////////////////////////////////////////////////////////
			m_unitsRootNode = new TreeNode("UnitsConversions");
			// Node Tags hold the XmlNodes they display, and the "Add ..." nodes hold the parent
			// under which a new element would go.
			m_unitsRootNode.Tag = m_curUnitsDoc.DocumentElement;

			// Create the Systems branch...
			TreeNode systemsNode = new TreeNode("Systems");
			m_unitsRootNode.Nodes.Add(systemsNode);
			TreeNode newSystem = new TreeNode("Add System");
			// Mark this item as selectable
			newSystem.Tag = m_curUnitsDoc.DocumentElement.SelectSingleNode("Systems");
			systemsNode.Nodes.Add(newSystem);
			
			TreeNode systemAttr = new TreeNode("#Attributes");
			newSystem.Nodes.Add(systemAttr);
			
			TreeNode systemCategories = new TreeNode("Categories");
			newSystem.Nodes.Add(systemCategories);
			
			TreeNode systemDispName = new TreeNode("DisplayName");
			newSystem.Nodes.Add(systemDispName);
			
			TreeNode systemDefUnits = new TreeNode("#Text");
			newSystem.Nodes.Add(systemDefUnits);

			TreeNode systemName = new TreeNode("System");
			newSystem.Nodes.Add(systemName);

			// Add the Categories branch...
			TreeNode catNode = new TreeNode("Categories");
			m_unitsRootNode.Nodes.Add(catNode);
			TreeNode newCat = new TreeNode("Add Category");
			// Mark this item as selectable
			newCat.Tag = m_curUnitsDoc.DocumentElement.SelectSingleNode("Categories");
			catNode.Nodes.Add(newCat);
			TreeNode catText = new TreeNode("#Text");
			newCat.Nodes.Add(catText);
			TreeNode catName = new TreeNode("Category");
			newCat.Nodes.Add(catName);

			// Add the Quantities branch...
			TreeNode quantitiesNode = new TreeNode("Quantities");
			m_unitsRootNode.Nodes.Add(quantitiesNode);
			TreeNode newQuantities = new TreeNode("Add Quantity");
			// Mark this item as selectable
			newQuantities.Tag = m_curUnitsDoc.DocumentElement;
			quantitiesNode.Nodes.Add(newQuantities);
			TreeNode newQuantity = new TreeNode("#New Quantity");
			newQuantities.Nodes.Add(newQuantity);
			TreeNode newQuantityAttr = new TreeNode("#Attributes");
			newQuantities.Nodes.Add(newQuantityAttr);
			TreeNode newQuantityCategories = new TreeNode("Categories");
			newQuantities.Nodes.Add(newQuantityCategories);
			TreeNode newQuantityDispName = new TreeNode("DisplayName");
			newQuantities.Nodes.Add(newQuantityDispName);
			TreeNode newQuantityName = new TreeNode("Name");
			newQuantities.Nodes.Add(newQuantityName);

			//////////////////////////////////////////////////////////////////

			// number format used to parse the conversion values
			NumberFormatInfo numFormat = Config.Instance.NumberProvider;

			foreach(XmlNode quantityNode in m_curUnitsDoc.DocumentElement.ChildNodes)
			{
				// Handle Systems node
				if(quantityNode.Name == "Systems")
				{
					systemsNode.Tag = quantityNode;

					// Process all Systems items
					foreach (XmlNode conversionGroupsNode in quantityNode.ChildNodes)
					{
						// Each System entry needs a DisplayName attribute; if it is missing,
						// catAttr is null and this throws.
						XmlAttribute catAttr = conversionGroupsNode.Attributes["DisplayName"];

						TreeNode systemNode =
							new TreeNode(conversionGroupsNode.InnerText + " (" + catAttr.InnerText + ")");

						systemNode.Tag = conversionGroupsNode;
						systemsNode.Nodes.Add(systemNode);
					}

					continue;
				}
				// Handle Categories node
				if(quantityNode.Name == "Categories")
				{
					catNode.Tag = quantityNode;

					// Process all Categories items
					foreach (XmlNode conversionGroupsNode in quantityNode.ChildNodes)
					{
						TreeNode catChildNode =
							new TreeNode(conversionGroupsNode.InnerText);

						catChildNode.Tag = conversionGroupsNode;
						catNode.Nodes.Add(catChildNode);

						// Keep a look up list of the categories
						newCats.Add(conversionGroupsNode.InnerText);
					}

					continue;
				}

				// This assumes every remaining child is a Quantity. A Quantity that has Name and
				// DisplayName but no Categories attribute throws when its label is built.
				XmlAttribute unitCatAttr = quantityNode.Attributes["Categories"];
				
				// Assume that all that are remaining are Quantity nodes, so display
				// them in the listbox with a double click event to open edit
				XmlAttribute nameAttr = quantityNode.Attributes["Name"];
				XmlAttribute dispNameAttr = quantityNode.Attributes["DisplayName"];

				// Children without both Name and DisplayName are skipped entirely.
				if(nameAttr != null && dispNameAttr != null)
				{
					TreeNode quantityTreeNode = new TreeNode(dispNameAttr.Value + 
						" (" + nameAttr.Value + ")" + " (" + unitCatAttr.Value + ")");
					quantitiesNode.Nodes.Add(quantityTreeNode);
					
					quantityTreeNode.Tag = quantityNode;
					TreeNode newConvGroupTree = new TreeNode("Add Conversion Group");
					newConvGroupTree.Tag = quantityNode;
					quantityTreeNode.Nodes.Add(newConvGroupTree);

					TreeNode newConvGroupNode = new TreeNode("#New ConversionGroup");
					newConvGroupTree.Nodes.Add(newConvGroupNode);
					TreeNode newConvGroupAttr = new TreeNode("#Attributes");
					newConvGroupTree.Nodes.Add(newConvGroupAttr);
					TreeNode newConvGroupCategories = new TreeNode("Categories");
					newConvGroupTree.Nodes.Add(newConvGroupCategories);
					TreeNode newConvGroupName = new TreeNode("Name");
					newConvGroupTree.Nodes.Add(newConvGroupName);
					TreeNode newConvGroupSystem = new TreeNode("System");
					newConvGroupTree.Nodes.Add(newConvGroupSystem);
					
					foreach (XmlNode convGroupNode in quantityNode.ChildNodes)
					{
						XmlAttribute categoryAttr = convGroupNode.Attributes["Categories"];
						XmlAttribute nameConvGroup = convGroupNode.Attributes["Name"];
						XmlAttribute attrSystem = convGroupNode.Attributes["System"];
						
						if(nameConvGroup != null)
						{
							// An empty System attribute is shown as "No System". A group with no
							// System attribute at all throws here.
							string strGroupSystem = (string.IsNullOrEmpty(attrSystem.Value))? "No System" : attrSystem.Value;
							TreeNode mConvGroupNode = new TreeNode("Conversion Group: " + nameConvGroup.Value 
								+ " (" + strGroupSystem + ") (" + categoryAttr.Value + ")");
							mConvGroupNode.Tag = convGroupNode;
							quantityTreeNode.Nodes.Add(mConvGroupNode);
							
							TreeNode newConvBranch = new TreeNode("Add Conversion");
							newConvBranch.Tag = convGroupNode;
							mConvGroupNode.Nodes.Add(newConvBranch);

							TreeNode newConvNode = new TreeNode("#New Conversion");
							newConvBranch.Nodes.Add(newConvNode);
							TreeNode newConvInner = new TreeNode("#InnerXml");
							// This Tag is the inner-XML template for a new conversion. It is the
							// only string Tag in the tree.
							newConvInner.Tag = "<Factor>0</Factor><Offset>0</Offset><Units></Units><System></System>";
							newConvBranch.Nodes.Add(newConvInner);
							TreeNode newConvAttr = new TreeNode("#Attributes");
							newConvBranch.Nodes.Add(newConvAttr);
							TreeNode newConvCategories = new TreeNode("Categories");
							newConvBranch.Nodes.Add(newConvCategories);
							TreeNode newConvText = new TreeNode("#Text");
							newConvBranch.Nodes.Add(newConvText);
							TreeNode newConvFactor = new TreeNode("Factor");
							newConvBranch.Nodes.Add(newConvFactor);
							TreeNode newConvOffset = new TreeNode("Offset");
							newConvBranch.Nodes.Add(newConvOffset);
							TreeNode newConvUnits = new TreeNode("Units");
							newConvBranch.Nodes.Add(newConvUnits);
							TreeNode newConvSystem = new TreeNode("System");
							newConvBranch.Nodes.Add(newConvSystem);
							
							string strQuantity = nameConvGroup.Value;
													
							// Fill conversion factors by processing any child nodes from the ConversionGroup
							foreach (XmlNode unitNode in convGroupNode.ChildNodes)
							{
								// Absent elements keep the defaults: factor 1.0 and offset 0.0,
								// which is an identity conversion.
								double dbFactor = 1.0, dbOffset = 0.0;
								string strUnit = string.Empty, strSystem = string.Empty, strCat = string.Empty;
								
								// Parse for categories if exists
								if(unitNode.Attributes["Categories"] != null)
								{
									strCat = unitNode.Attributes["Categories"].Value;
								}
								
								// Parse for Offset if exists
								XmlNode offsetNode = unitNode.SelectSingleNode("Offset");
								if(offsetNode != null)
								{
									// The text is parsed with the configured number format, so a
									// decimal separator that does not match throws FormatException
									// and aborts the whole rebuild.
									dbOffset = Double.Parse(offsetNode.InnerText, numFormat);
								}
								
								// Get system name for conversion
								XmlNode systemNode = unitNode.SelectSingleNode("System");
								if(systemNode != null)
								{
									strSystem = systemNode.InnerText;
								}
								
								// Parse for UnitName
								XmlNode unitsNode = unitNode.SelectSingleNode("Units");
								if(unitsNode != null)
								{
									strUnit = unitsNode.InnerText;
								}
								
								// Parse for Factor if exists
								XmlNode factorNode = unitNode.SelectSingleNode("Factor");
								if(factorNode != null)
								{
									dbFactor = Double.Parse(factorNode.InnerText, numFormat);
								}
								
								TreeNode convUnitNode = new TreeNode("Conversion: " + strUnit);
								convUnitNode.Tag = unitNode;
								mConvGroupNode.Nodes.Add(convUnitNode);
								
								TreeNode factorTreeNode = new TreeNode("Units: " + strUnit);
								factorTreeNode.Tag = unitsNode;
								convUnitNode.Nodes.Add(factorTreeNode);
								TreeNode factorValueTreeNode = new TreeNode(string.Format("Factor: {0}", dbFactor));
								factorValueTreeNode.Tag = factorNode;
								convUnitNode.Nodes.Add(factorValueTreeNode);
								TreeNode offsetTreeNode = new TreeNode(string.Format("Offset: {0}", dbOffset));
								offsetTreeNode.Tag = offsetNode;
								convUnitNode.Nodes.Add(offsetTreeNode);
								TreeNode systemTreeNode = new TreeNode("System: " + strSystem);
								systemTreeNode.Tag = systemNode;
								convUnitNode.Nodes.Add(systemTreeNode);
								
								// Parse for equivalence SameAs elements.
								XmlNode sameAsNode = unitNode.SelectSingleNode("SameAs");
								if (sameAsNode != null)
								{
									foreach (XmlNode equivalentNode in sameAsNode.ChildNodes)
									{
										if (equivalentNode.Name == "UnitEquivalence")
										{
											bool bCaseSensitive = false;
											if (equivalentNode.Attributes["CaseSensitive"] != null)
											{
												// bool.Parse accepts only "True" or "False",
												// ignoring case; any other text throws
												// FormatException.
												bCaseSensitive = bool.Parse(equivalentNode.Attributes["CaseSensitive"].Value);
											}
											
											// We have equivalent units, so add them
											string strEquivalentUnits = "";
											if (equivalentNode.Attributes["EquivalentUnits"] != null)
												strEquivalentUnits = equivalentNode.Attributes["EquivalentUnits"].Value;
											if (!string.IsNullOrEmpty(strEquivalentUnits) && equivalentNode.ChildNodes.Count > 0)
											{
												foreach (XmlNode uEquivNode in equivalentNode.ChildNodes)
												{
													if (uEquivNode.Name == "User")
													{
														bool bCaseSen = false;
														if (uEquivNode.Attributes["CaseSensitive"] != null)
														{
															bCaseSen = bool.Parse(uEquivNode.Attributes["CaseSensitive"].Value);
														}
														
														string strUser = uEquivNode.InnerText;

														new CBTriplet<string, string, string>(strQuantity, attrSystem.Value, strCat);
													}
												}
											}
										}
									}
								}
							}
						}
					}
				}
			}
			
			// Rebuild the left's panel Filtering section
			m_unitsFilterGroup.Controls.Clear();
			// The checkboxes are rebuilt from the Categories section, so categories that were not
			// declared there never appear as filters.
			if (newCats.Count > 0)
			{
				foreach (string item in newCats)
				{
					CheckBox itemBox = new CheckBox();
					itemBox.Text = item;
					itemBox.CheckedChanged += new EventHandler(units_filter_itemBox_CheckedChanged);
					m_unitsFilterGroup.Controls.Add(itemBox);
				}
			}

			// The tree is built and filtered last, after the new checkboxes exist; all of them
			// start unchecked, so the first view is unfiltered.
			RefreshUnitsTree();
		}
		
		private void units_filter_itemBox_CheckedChanged(object sender, EventArgs e)
		{
			// We need to refresh the units tab
			RefreshUnitsTree();
		}
		
		#endregion
	}
}
