/*
 * Drives two tabs of the debug view: an editor over the units XML document in m_curUnitsDoc, and a
 * files tab listing file groupings and temporary areas. Selecting a node in m_unitsTree calls
 * UpdateUnitsEditView, which builds label and text box rows from the node's XmlNode tag and
 * records each editor in m_unitsControls. The Update and Add buttons read that dictionary back
 * through SubmitUnitsForm or SubmitUnitsAddForm, write into the document, then call
 * RefreshUnitsTab, so the edit view must be built before either submit runs. The Use button loads
 * the edited document into UnitsManager for the conversion test combos. On the files side,
 * refreshFilesTab fills the directory labels, temp area combos and m_fileGroupings from AppComm,
 * and refreshFileListings builds the tree from that list.
 */
using System;
using System.Collections.Generic;
using System.Data;
using System.Diagnostics;
using System.Text;
using System.Windows.Forms;
using System.Xml;
using System.IO;



using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Gui.UserControls
{
	public partial class DebugViewControl : UserControl
	{
		/// <summary>
		/// Rebuilds the edit table for m_curSelectedUnitsNode and chooses a layout from the tree
		/// node's text, its parent's text or the XML element name. Tree nodes whose text starts
		/// with "Add " are templates: their children describe the fields of a new entry instead of
		/// holding data.
		/// </summary>
		public void UpdateUnitsEditView()
		{
			TreeNode curNode = m_curSelectedUnitsNode;
			if (curNode == null)
			{
				return;
			}

			XmlNode curXml = (XmlNode)curNode.Tag;

			// Clearing the dictionary along with the table keeps m_unitsControls matched to the
			// visible editors, because both submit methods write every entry still in it.
			m_unitsEditTable.Controls.Clear();
			m_unitsControls.Clear();

			if (curXml == null)
			{
				m_removeUnitItem.Enabled = false;
				return;
			}

			// Template children whose text starts with "#" are directives for SubmitUnitsAddForm
			// and get no row, so i only advances for real fields. For example, children
			// "#Attributes", "Name", "Symbol" give Name on row 0 and Symbol on row 1.
			if ((curNode.Text.StartsWith("Add ")) == true)
			{
				m_removeUnitItem.Enabled = false;
				string type = curNode.Text.Substring(4);
				int i = 0;
				foreach (TreeNode child in curNode.Nodes)
				{
					if (child.Text.StartsWith("#") == false)
					{
						addUnitsEditField(child.Text, null, null, i++);
					}
				}
				// The button row is the full child count, including directive children, so it
				// always lands at or below the last field row.
				addUnitsEditNewButton(curNode.Nodes.Count);
			}
			else if (
				(curXml.Name == "Systems") ||
				(curXml.Name == "Quantities")
				)
			{
				// The Systems and Quantities roots return with an empty table and leave
				// m_removeUnitItem as it was.
				return;
			}
			else if ((curNode.Parent != null) && (curNode.Parent.Text == "Quantities"))
			{
				// The attributes are passed as XmlNode tags, so submitting writes through
				// InnerText, which sets the attribute value. A missing attribute gives a null tag
				// and an empty box, and SubmitUnitsForm then creates it only if text was typed.
				addUnitsEditField("Categories", null, curXml.Attributes["Categories"], 0);
				addUnitsEditField("Name", null, curXml.Attributes["Name"], 1);
				addUnitsEditField("DisplayName", null, curXml.Attributes["DisplayName"], 2);
				addUnitsEditUpdateButton(3);
			}
			else if (
				(curXml.Name == "ConversionGroup")
				)
			{
				addUnitsEditField("Categories", null, curXml.Attributes["Categories"], 0);
				addUnitsEditField("Name", null, curXml.Attributes["Name"], 1);
				addUnitsEditField("System", null, curXml.Attributes["System"], 2);
				addUnitsEditUpdateButton(3);
			}
			else if ((curXml.Name == "Conversion"))
			{
				// A Conversion node gets Categories on row 0, then one row per child tree node
				// bound to that child's XmlNode, with Update placed after the last one.
				addUnitsEditField("Categories", null, curXml.Attributes["Categories"], 0);
				int row = 1;
				foreach (TreeNode child in curNode.Nodes)
				{
					addUnitsEditField(child.Text, null, (XmlNode)child.Tag, row++);
				}
				addUnitsEditUpdateButton(row);
			}
			else
			{
				m_removeUnitItem.Enabled = false;
			}
		}

		/// <summary>
		/// Puts a label in column 0 and an editor in column 1 of the same row. The editor's Tag
		/// holds the XmlNode that submit writes back to, or null. A repeated name replaces the
		/// earlier dictionary entry, so only the last editor with that name is submitted.
		/// </summary>
		private void addUnitsEditField(string name, Control control, XmlNode node, int row)
		{
			System.Windows.Forms.Label curLabel = new Label();
			curLabel.Text = name + " :";
			m_unitsEditTable.Controls.Add(curLabel, 0, row);

			if (control == null)
			{
				control = new TextBox();
				control.Dock = DockStyle.Fill;
			}
			control.Tag = node;
			if (node != null)
			{
				control.Text = node.InnerText;
			}
			m_unitsEditTable.Controls.Add(control, 1, row);
			m_unitsControls[name] = control;
		}

		private void addUnitsEditUpdateButton(int row)
		{
			Button button = new Button();
			button.Text = "Update";
			button.Click += new EventHandler(unitsEditUpdateBtn_Click);
			m_unitsEditTable.Controls.Add(button, 1, row);
		}

		private void addUnitsEditNewButton(int row)
		{
			Button button = new Button();
			button.Text = "Add";
			button.Click += new EventHandler(unitsEditAddBtn_Click);
			m_unitsEditTable.Controls.Add(button, 1, row);
		}

		/// <summary>
		/// Writes each registered editor into its tagged node. Untagged editors become attributes
		/// on the selected element only when their text is non-empty, so an empty box never adds an
		/// attribute, while an emptied box over an existing node clears that node's text.
		/// </summary>
		public void SubmitUnitsForm()
		{
			XmlNode xmlNode = (XmlNode)m_curSelectedUnitsNode.Tag;

			foreach (string fieldName in m_unitsControls.Keys)
			{
				Control txtField = m_unitsControls[fieldName];
				XmlNode curNode = (XmlNode)txtField.Tag;
				if (curNode == null)
				{
					if ((xmlNode is XmlElement) && (string.IsNullOrEmpty(txtField.Text) == false))
					{
						((XmlElement)xmlNode).SetAttribute(fieldName, txtField.Text);
					}
					continue;
				}
				curNode.InnerText = txtField.Text;
			}
		}

		/// <summary>
		/// Walks the template's children in order. "#" entries switch the mode used by the plain
		/// fields after them, and each plain field reads the editor registered under its text.
		/// Modes: "#Text" adds fields as child elements of innerNode, which defaults to the
		/// selected element. "#New X" appends a new element X to the selected node and makes it
		/// innerNode. "#Attributes" sets attributes. "#InnerXml" fills innerNode from the child's
		/// string Tag, and later fields then fill existing children by name. With no directive yet,
		/// each field becomes a new child element.
		/// </summary>
		public void SubmitUnitsAddForm()
		{
			TreeNode curTree = m_curSelectedUnitsNode;
			XmlNode curXml = (XmlNode)curTree.Tag;

			bool isAttributes = false;
			bool isInnerValue = false;
			bool isInnerXML = false;
			XmlElement innerNode = null;

			foreach (TreeNode child in curTree.Nodes)
			{
				string fieldName = child.Text;

				if (fieldName.StartsWith("#") == true)
				{
					if (fieldName == "#Text")
					{
						isInnerValue = true;
						isAttributes = false;
						// An innerNode already set by an earlier "#New" stays the target, so "#New
						// Unit" then "#Text" puts the text fields under Unit.
						if ((curXml is XmlElement) && (innerNode == null))
						{
							innerNode = (XmlElement)curXml;
						}
					}
					else if (fieldName.StartsWith("#New ") == true)
					{
						string nodeName = fieldName.Substring(5);
						innerNode = m_curUnitsDoc.CreateElement(nodeName);
						curXml.AppendChild(innerNode);
					}
					else if (fieldName == "#Attributes")
					{
						isAttributes = true;
						isInnerValue = false;
					}
					else if (fieldName == "#InnerXml")
					{
						// Needs innerNode set by an earlier "#New" or "#Text" directive in the
						// same template.
						innerNode.InnerXml = (string)child.Tag;
						isInnerXML = true;
					}
					continue;
				}

				// The lookup relies on UpdateUnitsEditView having registered an editor under this
				// exact child text for the same template node.
				Control txtField = m_unitsControls[fieldName];
				// The flags are tested in this order, and "#InnerXml" does not clear the other
				// two, so an earlier "#Text" or "#Attributes" mode still wins after it.
				if (isInnerValue == true)
				{
					XmlElement subNode = m_curUnitsDoc.CreateElement(fieldName);
					innerNode.AppendChild(subNode);
					subNode.InnerText = txtField.Text;
				}
				else if (isAttributes == true)
				{
					if (innerNode != null)
					{
						innerNode.SetAttribute(fieldName, txtField.Text);
					}
					else if (curXml is XmlElement)
					{
						((XmlElement)curXml).SetAttribute(fieldName, txtField.Text);
					}
				}
				else if (isInnerXML == true)
				{
					// The field name is used as an XPath relative to innerNode, so the inner XML
					// set above must contain a matching child.
					innerNode.SelectSingleNode(fieldName).InnerText = txtField.Text;
				}
				else
				{
					XmlElement subNode = m_curUnitsDoc.CreateElement(fieldName);
					subNode.InnerText = txtField.Text;
					if (innerNode != null)
					{
						innerNode.AppendChild(subNode);
					}
					else if (curXml != null)
					{
						curXml.AppendChild(subNode);
					}
				}
			}

		}

		/// <summary>
		/// Writes the edits into the document, then rebuilds the tab so the tree shows them.
		/// </summary>
		private void unitsEditUpdateBtn_Click(object sender, EventArgs e)
		{
			SubmitUnitsForm();

			RefreshUnitsTab();
		}

		private void unitsEditAddBtn_Click(object sender, EventArgs e)
		{
			SubmitUnitsAddForm();

			RefreshUnitsTab();
		}

		/// <summary>
		/// Shows the selected element's XML text, then stores the selection before rebuilding,
		/// because UpdateUnitsEditView reads m_curSelectedUnitsNode.
		/// </summary>
		private void m_unitsTree_AfterSelect(object sender, TreeViewEventArgs e)
		{
			XmlNode curXml = (XmlNode)e.Node.Tag;
			if (curXml != null)
			{
				m_unitsText.Text = curXml.OuterXml;
			}
			m_curSelectedUnitsNode = e.Node;
			UpdateUnitsEditView();
		}

		private void m_removeUnitItem_Click(object sender, EventArgs e)
		{
			// Root tree nodes have no parent and cannot be removed this way.
			if (m_curSelectedUnitsNode.Parent != null)
			{
				XmlNode curXml = (XmlNode)m_curSelectedUnitsNode.Tag;
				// Selection moves to the parent before the node is removed from the document.
				m_curSelectedUnitsNode = m_curSelectedUnitsNode.Parent;
				curXml.ParentNode.RemoveChild(curXml);
				RefreshUnitsTab();
			}
		}

		private void m_exportUnitsBtn_Click(object sender, EventArgs e)
		{
			SaveFileDialog save = new SaveFileDialog();
			save.FileName = "UnitsConversions.xml";
			save.Filter = "XML (*.xml)|*.xml";
			if (save.ShowDialog() == System.Windows.Forms.DialogResult.OK)
			{
				// Saves the whole edited units document, not only the selected node.
				m_curUnitsDoc.Save(save.FileName);
			}
		}

		public void UpdateUnitsTest()
		{
			m_unitsTestQuantityCmb.Items.Clear();
			List<string> quantities = UnitsManager.Instance.GetQuantities();
			foreach (string quant in quantities)
			{
				m_unitsTestQuantityCmb.Items.Add(quant);
			}
		}

		private void m_unitsUseBtn_Click(object sender, EventArgs e)
		{
			// Loads the edited document into UnitsManager so the test combos and conversion use
			// the current edits, not the saved file.
			UnitsManager.Instance.ReloadUnitsFromXmlDoc(m_curUnitsDoc);
			UpdateUnitsTest();
		}

		private void m_unitsTestQuantityCmb_SelectedIndexChanged(object sender, EventArgs e)
		{
			var quantityName = (string)m_unitsTestQuantityCmb.SelectedItem;
			var units = UnitsManager.Instance.GetUnits(quantityName);
			m_unitsTestSelectionCmb.Items.Clear();
			m_unitsTestConvertToCmb.Items.Clear();
			// Both unit combos get the same list, so any unit of the quantity can be converted to
			// any other.
			foreach (string unit in units)
			{
				m_unitsTestSelectionCmb.Items.Add(unit);
				m_unitsTestConvertToCmb.Items.Add(unit);
			}
		}

		/// <summary>
		/// Runs only when both units are chosen and there is input text. The input is parsed with
		/// the number format from Config.Instance.NumberProvider, so its decimal separator follows
		/// that setting.
		/// </summary>
		private void m_unitsTestRunBtn_Click(object sender, EventArgs e)
		{
			if (
				(m_unitsTestSelectionCmb.SelectedIndex >= 0) &&
				(m_unitsTestConvertToCmb.SelectedIndex >= 0) &&
				(string.IsNullOrEmpty(m_unitsTestInput.Text) == false)
				)
			{
				var nf = Config.Instance.NumberProvider;
				double input = double.Parse(m_unitsTestInput.Text, nf);
				m_unitsTestValue.Text = string.Format("{0}",
					UnitsManager.Instance.ConvertDouble(input,
						(string)m_unitsTestQuantityCmb.SelectedItem,
						(string)m_unitsTestSelectionCmb.SelectedItem,
						(string)m_unitsTestConvertToCmb.SelectedItem));
			}
		}

		#region Files
		private void m_filesTempAreasCmb_SelectedIndexChanged(object sender, EventArgs e)
		{
			refreshFileListings();

			// Choosing any temp area other than the first clears the file group selection.
			if (m_filesTempAreasCmb.SelectedIndex > 0)
			{
				m_fileGroupsCmb.SelectedIndex = -1;
			}
		}

		private void m_fileGroupsCmb_SelectedIndexChanged(object sender, EventArgs e)
		{
			// Index 0 is "All", so Save and Open are enabled only for one specific grouping.
			m_filesSaveGroupBtn.Enabled = (m_fileGroupsCmb.SelectedIndex > 0);
			m_filesOpenGroupBtn.Enabled = (m_fileGroupsCmb.SelectedIndex > 0);

			refreshFileListings();

			if (m_filesSaveGroupBtn.Enabled)
			{
				m_filesTempAreasCmb.SelectedIndex = -1;
			}
		}

		private void m_filesAddTempArea_Click(object sender, EventArgs e)
		{
			ICommContext context = getSelectedContext();
			// With the box checked the typed name is used; otherwise AppComm.CreateNewTempArea is
			// given only the context.
			if (m_filesAddTempAreaUseName.Checked == true)
			{
				AppComm.CreateNewTempArea(m_filesAddToTempTxt.Text, context);
			}
			else
			{
				AppComm.CreateNewTempArea(context);
			}
			refreshFilesTab();
		}

		private void m_filesFindBtn_Click(object sender, EventArgs e)
		{
			OpenFileDialog open = new OpenFileDialog();
			open.CheckFileExists = true;
			if (open.ShowDialog() == DialogResult.OK)
			{
				m_filesAddNew.Text = open.FileName;
			}
			checkAddFileButton();
		}

		private void m_filesFindLoc_Click(object sender, EventArgs e)
		{
		}

		private void m_refreshFilesBtn_Click(object sender, EventArgs e)
		{
			refreshFilesTab();
		}

		/// <summary>
		/// Add File needs both a path and a parent object. It is rechecked when either input
		/// changes.
		/// </summary>
		private void checkAddFileButton()
		{
			bool enabled = true;
			enabled &= !string.IsNullOrEmpty(m_filesAddNew.Text);
			enabled &= (m_filesParentObjCtrl.SelectedItem != null);
			m_filesAddFileBtn.Enabled = enabled;
		}

		/// <summary>
		/// Calls UpdateCurrentContext first so every directory and list below is read from the
		/// current context. The combos are refilled and given selections, which fires their change
		/// handlers.
		/// </summary>
		private void refreshFilesTab()
		{
			UpdateCurrentContext();
			var context = getSelectedContext();

			m_filesWorkingDir.Text = AppComm.GetWorkingDirectory(context);
			m_filesAppDir.Text = AppComm.GetApplicationDirectory(context);
			m_filesSessionDir.Text = AppComm.GetSessionDirectory(context);
			m_filesTempDir.Text = AppComm.GetTemporaryDirectory(context);

			if (context.CurrentPackage != null)
			{
				m_filesPackageDir.Text = context.CurrentPackage.GetDirectory(false, context);
			}
			else
			{
				m_filesPackageDir.Text = "";
			}

			m_filesTempAreasCmb.Items.Clear();
			m_filesAddToTempRootArea.Items.Clear();
			// "Temporary Root" takes index 0 here, so with no areas this combo still selects it,
			// while m_filesTempAreasCmb gets -1 and no selection.
			m_filesAddToTempRootArea.Items.Add("Temporary Root");

			string[] areaNames = AppComm.GetCurrentTempAreaNames(context).ToArray();
			foreach (string areaName in areaNames)
			{
				m_filesTempAreasCmb.Items.Add(areaName);
				m_filesAddToTempRootArea.Items.Add(areaName);
			}
			m_filesTempAreasCmb.SelectedIndex = m_filesTempAreasCmb.Items.Count - 1;
			m_filesAddToTempRootArea.SelectedIndex = m_filesAddToTempRootArea.Items.Count - 1;
			
			m_fileGroupsCmb.Items.Clear();
			// "All" sits at index 0, so combo index i maps to m_fileGroupings[i - 1].
			m_fileGroupsCmb.Items.Add("All");

			if (m_fileGroupings == null)
			{
				m_fileGroupings = new List<IFileGroupingComm>();
			}
			// Replaces the list with every IFileGroupingComm child that AppComm returns for the
			// true flag.
			m_fileGroupings = AppComm.GetCommChildren<IFileGroupingComm>(true);
			foreach (var fGoup in m_fileGroupings)
			{
				m_fileGroupsCmb.Items.Add(fGoup);
			}

			m_filesAddToTempTxt.Text = "";
			m_filesAddTempAreaUseName.Checked = false;
			m_filesAddTempArea.Enabled = true;
			m_fileGroupsCmb.SelectedIndex = 0;
			m_filesGroupTypesCmb.SelectedIndex = 0;
			refreshFileListings();
		}

		private void m_filesAddToTempRootArea_SelectedIndexChanged(object sender, EventArgs e)
		{
		}

		/// <summary>
		/// Index 0 shows every grouping. A higher index shows one grouping and makes it the parent
		/// for new files. Index -1 leaves the tree empty.
		/// </summary>
		private void refreshFileListings()
		{
			m_filesTree.Nodes.Clear();

			if (m_fileGroupsCmb.SelectedIndex == 0)
			{
				foreach (var fGoup in m_fileGroupings)
				{
					buildFilesTree(m_filesTree.Nodes, fGoup);
				}
			}
			else if (m_fileGroupsCmb.SelectedIndex > 0)
			{
				IFileGroupingComm fGoup = m_fileGroupings[m_fileGroupsCmb.SelectedIndex - 1];
				buildFilesTree(m_filesTree.Nodes, fGoup);
				m_filesParentObjCtrl.SelectedItem = fGoup;
				checkAddFileButton();
			}
		}

		/// <summary>
		/// Builds tree nodes recursively. Groupings are labelled with their segment and name path
		/// and recurse into Atoms, containers recurse into their IFileComm children, and files show
		/// their full path. Each node's Tag holds its object. Branches are tested in order, so an
		/// object matching more than one interface takes the first, and other types get no node.
		/// </summary>
		private void buildFilesTree(TreeNodeCollection parent, ICommBase comm)
		{
			ICommContext context = getSelectedContext();

			if (comm is IFileGroupingComm)
			{
				var fGoup = (IFileGroupingComm)comm;
				var go = new TreeNode(fGoup.GetSegment(context) + " <" + fGoup.GetCurrentNamePath() + ">");
				go.Tag = comm;
				parent.Add(go);
				foreach (var file in fGoup.Atoms)
				{
					buildFilesTree(go.Nodes, file);
				}
			}
			else if (comm is IContainerComm)
			{
				var contain = (IContainerComm)comm;
				var go = new TreeNode(comm.ToString ());
				go.Tag = comm;
				parent.Add(go);
				foreach (IFileComm child in contain)
				{
					buildFilesTree(go.Nodes, child);
				}
			}
			else if (comm is IFileComm)
			{
				var file = (IFileComm)comm;
				var go = new TreeNode(file.FullPath);
				go.Tag = file;
				parent.Add(go);
			}
		}
		#endregion

		private void m_filesNewGroupTxt_TextChanged(object sender, EventArgs e)
		{
		}

		private void m_filesAddToTempTxt_TextChanged(object sender, EventArgs e)
		{
			// Add Temp Area is enabled when the name box is checked or text is present.
			m_filesAddTempArea.Enabled = ((m_filesAddTempAreaUseName.Checked == true) ||
				(string.IsNullOrEmpty(m_filesAddToTempTxt.Text) == false));
		}

		private void m_filesAddTempAreaUseName_CheckedChanged(object sender, EventArgs e)
		{
			m_filesAddTempArea.Enabled = ((m_filesAddTempAreaUseName.Checked == true) ||
				(string.IsNullOrEmpty(m_filesAddToTempTxt.Text) == false));
			// The name box is editable only while its checkbox is checked.
			m_filesAddToTempTxt.Enabled = m_filesAddTempAreaUseName.Checked;
		}

		/// <summary>
		/// Creates an owning FileComm named after the chosen file. A non-empty group name first
		/// creates a grouping under the selected parent, with its area parsed by Enum.Parse from
		/// the group type text, which must match a FileDirectoryAreas name. The file goes inside
		/// that grouping, becomes a non-owner when the area is Temporary, and the grouping becomes
		/// the selected parent. SetFile runs only after the file is attached to its parent.
		/// </summary>
		private void m_filesAddFileBtn_Click(object sender, EventArgs e)
		{
			ICommContext context = getSelectedContext();
			FileComm file = new FileComm();
			FileInfo info = new FileInfo(m_filesAddNew.Text);
			file.Name = info.Name;
			file.IsOwner = true;

			IContainerComm parent = (IContainerComm)m_filesParentObjCtrl.SelectedItem;

			if (string.IsNullOrEmpty(m_filesNewGroupTxt.Text) == false)
			{
				var go = new FileGroupingComm();
				go.Name = m_filesNewGroupTxt.Text;
				go.TargetDirectory = (FileDirectoryAreas)Enum.Parse(typeof (FileDirectoryAreas), (string)m_filesGroupTypesCmb.Items[m_filesGroupTypesCmb.SelectedIndex]);
				parent.Add(go);
				parent = go;
				file.IsOwner = (go.TargetDirectory != FileDirectoryAreas.Temporary);
				parent.Add(file);
				m_filesParentObjCtrl.SelectedItem = go;
			}
			else
			{
				parent.Add(file);
			}

			file.SetFile(m_filesAddNew.Text, context);

			// The tab is refreshed before the inputs are cleared, so the new file shows in the
			// tree.
			refreshFilesTab();
			m_filesNewGroupTxt.Text = "";
			m_filesAddNew.Text = "";
		}

		private void m_filesParentObjCtrl_OnSelected(object sender, ICommBase comm)
		{
			checkAddFileButton();
		}

		private void m_filesSaveGroupBtn_Click(object sender, EventArgs e)
		{
			ICommContext context = getSelectedContext();
			var group = (IFileGroupingComm)m_fileGroupsCmb.SelectedItem;

			SaveFileDialog save = new SaveFileDialog();
			save.Filter = "File Group (*.zip)|*.zip";
			save.DefaultExt = "zip";
			save.InitialDirectory = m_filesWorkingDir.Text;
			// The dialog offers the group's name, and the chosen path is also copied into
			// m_filesAddNew.
			save.FileName = group.Name;
			if (save.ShowDialog() == DialogResult.OK)
			{
				m_filesAddNew.Text = save.FileName;
				group.ZipGroup(save.FileName, context);
			}
		}

		private void zipGroup (IFileGroupingComm group, bool open)
		{
			ICommContext context = getSelectedContext();
			// A random folder name under the session directory gives each zip its own folder, so
			// repeated opens never collide on the group's file name.
			var workingDir = Path.Combine (context.CurrentApplication.GetSessionDirectory(context), Path.GetRandomFileName ());
			Directory.CreateDirectory (workingDir);

			var filename = group.Name + ".zip";
			var pathName = Path.Combine (workingDir, filename);

            group.ZipGroup (pathName, context);
			// Explorer opens with the new zip selected.
			Process.Start("explorer.exe", "/n /select,"+pathName);
		}

		private void m_filesOpenGroupBtn_Click(object sender, EventArgs e)
		{
			var group = (IFileGroupingComm)m_fileGroupsCmb.SelectedItem;

			zipGroup (group, true);
		}

		private void m_filesMenuOpenFolder_Click(object sender, EventArgs e)
		{
			ICommContext context = getSelectedContext();
			TreeNode curNode = m_filesTree.SelectedNode;
			if (curNode != null)
			{
				if (curNode.Tag is IFileGroupingComm)
				{
					var group = (IFileGroupingComm)curNode.Tag;
					// For a grouping, the parent of its directory is selected in Explorer; a file
					// is selected directly.
					var dirName = Path.GetDirectoryName (group.GetDirectory (context));
					Process.Start("explorer.exe", "/n /select,"+dirName);
				}
				else
				{
					var file = (IFileComm)curNode.Tag;
					Process.Start("explorer.exe", "/select,"+file.FullPath);
				}
			}
		}

		private void m_filesMenuOpenItem_Click(object sender, EventArgs e)
		{
			TreeNode curNode = m_filesTree.SelectedNode;
			if (curNode != null)
			{
				if (curNode.Tag is IFileGroupingComm)
				{
					var group = (IFileGroupingComm)curNode.Tag;
					zipGroup (group, true);
				}
				else
				{
					var file = (IFileComm)curNode.Tag;
					// Process.Start on a file path opens it with the shell's associated program.
					Process.Start(file.FullPath);
				}
			}
		}

		private void m_filesTree_DoubleClick(object sender, EventArgs e)
		{
			TreeNode curNode = m_filesTree.SelectedNode;
			if (curNode != null)
			{
				if (curNode.Tag is IFileGroupingComm)
				{
					var group = (IFileGroupingComm)curNode.Tag;
					// Double-click acts like the Open menu item: a grouping is zipped and shown, a
					// file is opened.
					zipGroup (group, true);
				}
				else
				{
					var file = (IFileComm)curNode.Tag;
					Process.Start(file.FullPath);
				}
			}
		}

		private void m_filesTree_MouseDown(object sender, MouseEventArgs e)
		{
			if (e.Button == MouseButtons.Right)
			{
				// Right-click moves the selection to the node under the pointer, so the context
				// menu acts on it; clicking empty space clears the selection.
				m_filesTree.SelectedNode = m_filesTree.GetNodeAt(e.Location);
			}
		}

		private void tableLayoutPanel3_Paint(object sender, PaintEventArgs e)
		{

		}

		private void m_unitsFilterGroup_Enter(object sender, EventArgs e)
		{

		}

		private void m_savedSearch_Click(object sender, EventArgs e)
		{

		}

		/// <summary>
		/// Exports the Environment table as tab-separated text. The header ends each column name
		/// with a tab, and each row writes only its first four columns.
		/// </summary>
		private void saveEnvironVarsBtn_Click(object sender, EventArgs e)
		{
			SaveFileDialog save = new SaveFileDialog();
			save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
			DateTime now = DateTime.Now;
			// The date and time parts are not zero-padded.
			save.FileName = string.Format("Environment_{0}{1}{2}.{3}{4}{5}.txt", now.Year, now.Month, now.Day, now.Hour, now.Minute, now.Second);
			if (save.ShowDialog () != DialogResult.OK) 
			{
				return;
			}

			StringBuilder buffer = new StringBuilder ();
			DataTable table = m_environmentData.Tables ["Environment"];
			foreach (DataColumn column in table.Columns)
			{
				buffer.Append (column.ColumnName + "\t");
			}
			buffer.AppendLine ();

			foreach (DataRow row in table.Rows) 
			{
				buffer.AppendLine (string.Format ("{0}\t{1}\t{2}\t{3}",
					row[0], row[1], row[2], row[3]));
			}
			File.WriteAllText(save.FileName, buffer.ToString());
		}

		private void m_saveFilesListBtn_Click(object sender, EventArgs e)
		{
			SaveFileDialog save = new SaveFileDialog();
			save.InitialDirectory = Environment.GetFolderPath(Environment.SpecialFolder.Personal);
			DateTime now = DateTime.Now;
			save.FileName = string.Format("AddFileInformation_{0}{1}{2}.{3}{4}{5}.txt", now.Year, now.Month, now.Day, now.Hour, now.Minute, now.Second);
			save.ShowDialog();
		}

		protected override void Dispose (bool disposing)
		{
			// Disposes designer components only on explicit disposal, then lets the base class
			// release the control.
			if (disposing && (components != null)) {
				components.Dispose ();
			}
			base.Dispose (disposing);
		}
	}
}
