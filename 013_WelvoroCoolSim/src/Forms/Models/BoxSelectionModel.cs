/*
 * Builds the data for a selection-list dialog over the geometry document and turns the dialog's
 * actions back into viewport selections and document commands. The constructor takes
 * "GraphicsViewPort" from the context. Load walks the document's "Graphics" selections and
 * collapses each entry into a listed item: racks and tiles become their parent row, ducts and
 * diffusers become a root duct, and grouped objects become their group. The result fills
 * m_categoryNames and m_nameGuid, and Load then fires "UpdateAndShowDialog". Later commands carry
 * display names, which are resolved through m_nameGuid, so Load must have filled it before any
 * handler runs.
 */
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Graphics.ViewSpecs;
using System;
using System.Collections.Generic;
using System.Linq;

namespace Welvoro.CoolSim.Forms.Models
{
    internal class BoxSelectionModel : ModelBase
    {
		/// <summary>
		/// Stays null when the context has no viewport of this type; Load then builds nothing.
		/// </summary>
		GraphicsViewportViewSpec m_graphicsViewPort;
		/// <summary>
		/// Maps object type to display name to member names; entries that are not groups get an
		/// empty member set.
		/// </summary>
		Dictionary<string, Dictionary<string, HashSet<string>>> m_categoryNames;
        /// <summary>
        /// Maps display name to GUID; if two objects share a name, the first GUID added is kept.
        /// </summary>
        Dictionary<string, string> m_nameGuid;
		/// <summary>
		/// Incremented once per group added; populateSelectionData does not reset it.
		/// </summary>
		int m_groupCount;
		public BoxSelectionModel(ICommContext context) : base(context)
        {
			object? viewPort = Context.GetDataItem("GraphicsViewPort");
            if (viewPort != null && viewPort is GraphicsViewportViewSpec)
			{
				m_graphicsViewPort = viewPort as GraphicsViewportViewSpec;
			}
		}

        public override void HandleCommandEvent(IView sender, CommandEventArgs args)
        {
            switch (args.CommandName)
            {
				case "UpdateSelection":
					updateSelection(args.Data);
					break;
				case "GroupSelected":
					groupSelected(args.Data);
					break;
				case "OpenEditor":
					openEditor(args);
					break;
				case "HideObject":
					hideObject(args);
					break;
				case "NearlyHideObject":
					nearlyHideObject(args);
					break;
				case "ShowObject":
					showObject(args);
					break;
				default:
					break;
			}
        }
        public override void Load()
        {
            if (m_graphicsViewPort != null)
            {
				populateSelectionData();
			}
        }

		private void updateSelection(Dictionary<string, object> data)
        {
			// Malformed data is ignored silently rather than reported.
			if ( !data.ContainsKey("SelectionList") || !(data["SelectionList"] is List<string>) ||
				 !data.ContainsKey("SelectionState") || !(data["SelectionState"] is bool)) { return; }

			List<string> selectEntries = data["SelectionList"] as List<string>;
			bool selectionState = (bool)data["SelectionState"];
            if (selectEntries != null)
            {
				// A one-name list goes through doSelection; an empty list does nothing.
				if (selectEntries.Count == 1)
                {
					doSelection(selectEntries[0], selectionState);

				}
				else if( selectEntries.Count > 1){
                    doMultipleSelection(selectEntries, selectionState);
                }
			}
		}

		/// <summary>
		/// The incoming data is not used; the command runs with a null target and a new empty data
		/// dictionary.
		/// </summary>
		private void groupSelected(Dictionary<string, object> data)
        {
			GroupObjectsCommand groupCommand = new GroupObjectsCommand();
			CommandEventArgs args = new CommandEventArgs("GroupObjectsCommand", "", Context, new Dictionary<string, object>());
            
			groupCommand.Run(null, args);
		}

		private void openEditor(CommandEventArgs args)
		{
			Dictionary<string, object> data = args.Data;
			if( data.ContainsKey("SelectedObjectName") && data["SelectedObjectName"] is string)
            {
			    // The dictionary indexer throws when the name was never collected by Load.
			    string guid = m_nameGuid[(string)data["SelectedObjectName"]];
                var currentRootDocument = Context.CurrentRootDocument;
				var graphicsDocument = (IGeometryDocument)currentRootDocument;
				var geometryComm = currentRootDocument.FindObject<IGeometryComm>(guid, Context);
                // Ordinary objects open in the graphics engine's editor; groups instead run
                // EditGroupCommand with the group's GUID as both the data path and the target
                // path.
                if(geometryComm != null && geometryComm is not GeometryGroup)
                {
                  ((GraphicsComm)((IContainerComm)Context.CurrentApplication)["GraphicsEngine"]).OpenEditor(graphicsDocument, geometryComm, Context);
                }
                else if(geometryComm is GeometryGroup) {
					var editGroupCommand = new EditGroupCommand()
					{
						Name = "Edit Group",
						ForObjectType = geometryComm.FullType,
						DataPath = geometryComm.GUID,
						TargetPaths = geometryComm.GUID
					};

					editGroupCommand.Run(null, args);
				}
				

			}
		}
		private void hideObject(CommandEventArgs args)
		{
			Dictionary<string, object> data = args.Data;
			if (data.ContainsKey("SelectedObjectName") && data["SelectedObjectName"] is string)
			{
				// The resolved object is passed as the command's target, with its GUID as the data
				// path.
				string guid = m_nameGuid[(string)data["SelectedObjectName"]];
				IGeometryComm existingObj = Context.CurrentRootDocument.FindObject<IGeometryComm>(guid, Context);
				var hideCmd = new HideSelectedObjectCommand()
				{
					ForObjectType = existingObj.Type,
					DataPath = guid,
				};

				hideCmd.Run(existingObj, args);
			}
	    }
        private void nearlyHideObject(CommandEventArgs args)
        {
			Dictionary<string, object> data = args.Data;
			if (data.ContainsKey("SelectedObjectName") && data["SelectedObjectName"] is string)
			{
				string guid = m_nameGuid[(string)data["SelectedObjectName"]];
				IGeometryComm existingObj = Context.CurrentRootDocument.FindObject<IGeometryComm>(guid, Context);
				// Uses the same lookup as hideObject but runs the nearly-hide command.
				var hideCmd = new NearelyHideSelectedObjects()
				{
					ForObjectType = existingObj.Type,
					DataPath = guid,
				};

				hideCmd.Run(existingObj, args);
			}
		}
        private void showObject(CommandEventArgs args)
        {
			Dictionary<string, object> data = args.Data;
			if (data.ContainsKey("SelectedObjectName") && data["SelectedObjectName"] is string)
			{
				// Uses the same lookup as hideObject but runs the command that shows the
				// individual object.
				string guid = m_nameGuid[(string)data["SelectedObjectName"]];
				IGeometryComm existingObj = Context.CurrentRootDocument.FindObject<IGeometryComm>(guid, Context);
				var showCmd = new ShowIndividualObjectCommand()
				{
					ForObjectType = existingObj.Type,
					DataPath = guid,
				};

				showCmd.Run(existingObj, args);
			}
		}

		private void doSelection(string name, bool selectionState)
		{
			// Names that Load did not collect are ignored here.
			if (m_graphicsViewPort != null && m_nameGuid.ContainsKey(name))
			{
				var geomObj = GeometryDocument.FindObject<ICommBase>(m_nameGuid[name], Context) as IGeometryComm;
				// Groups, rows and ducts are sent down the multi-select path so their members are
				// selected together; for example, a TileRow selects each of its tiles rather than
				// the row itself.
				if(geomObj is IGeometryGroup || geomObj is RackRow || geomObj is TileRow || geomObj is NewDuct)
                {
					var selectedItems = new List<IGeometryComm>();
					selectedItems.Add(geomObj);
                    doMultipleSelection(selectedItems, selectionState);
					return;
				}
				if (selectionState)
				{
					m_graphicsViewPort.FireSelectAddGraphicsObject(m_nameGuid[name], true);
				}
				else
				{
					m_graphicsViewPort.FireDeselectGraphicsObject(m_nameGuid[name], true);
				}

			}
		}

		private void doMultipleSelection(List<string> selectionNames, bool selectionState)
		{
			var geomCommList = new List<IGeometryComm>();
			foreach (string name in selectionNames)
			{
				// Unlike doSelection, an unknown name makes the indexer throw here; objects that
				// are not geometry are skipped.
				ICommBase? baseObject = GeometryDocument.FindObject<ICommBase>(m_nameGuid[name], Context);
				if (baseObject is IGeometryComm)
				{
				  IGeometryComm geomObj = baseObject as IGeometryComm;
				  geomCommList.Add(geomObj);
                }

			}
            doMultipleSelection(geomCommList, selectionState);
		}

		private void doMultipleSelection(List<IGeometryComm> geomCommList, bool selectionState)
        {
			var selectedObjects = new List<string>();

			foreach (IGeometryComm geomObj in geomCommList)
			{
				// A group contributes the DataPath of each of its items, but not its own
				// identifier.
				if (geomObj is IGeometryGroup)
				{
		            List<IGeometryGroup> groupChildren       = (geomObj as IGeometryGroup).GetAllItems();
					foreach (IGeometryGroup child in groupChildren)
					{
                       selectedObjects.Add(child.DataPath.Value);
					}
				}
				else if(geomObj is RackRow || geomObj is TileRow)
				{
					// A row contributes only its children's GUIDs.
					var children = geomObj.GetGeometryChildren<IGeometryComm>(Context);
					foreach (IGeometryComm child in children)
					{
						selectedObjects.Add(child.GUID);
					}
				}
				else if(geomObj is NewDuct)
                {
					// A duct contributes its own GUID plus every GUID returned by
					// GetAllGeometryChildren.
					List<IGeometryComm> children = geomObj.GetAllGeometryChildren(Context);
					selectedObjects.Add(geomObj.GUID);
					foreach (IGeometryComm child in children)
					{
						selectedObjects.Add(child.GUID);
					}
				}
				else
				{
					selectedObjects.Add(geomObj.GUID);
				}
			}
			// The whole collected list is selected or deselected in a single viewport event.
			if (selectionState)
				{
					m_graphicsViewPort.FireSelectMultipleGraphicsObject(selectedObjects, true);
			}
				else
				{
					m_graphicsViewPort.FireDeselectMultipleGraphicsObject(selectedObjects, true);
				}
		}

		private void populateSelectionData()
        {
			// Both maps are rebuilt from scratch on each Load.
			m_categoryNames = new Dictionary<string, Dictionary<string, HashSet<string>>>();
			m_nameGuid = new Dictionary<string, string>();

			Dictionary<string, List<IDocumentComm>> selectionDictionary = GeometryDocument.GetSelections("Graphics", Context);

			// The first GeometryGroupContainer is taken by index, so a document without one throws
			// here.
			IContainerComm geometryGroupCont = (IContainerComm)GeometryDocument.GetCommChildrenByType("GeometryGroupContainer", false)[0];
			List<IGeometryGroup> groupList = new List<IGeometryGroup>();
			foreach (string name in selectionDictionary.Keys)
			{
				foreach (var geomEntry in selectionDictionary[name])
				{
					// When groups exist, a grouped object is listed through its group, and
					// groupList ensures each group is added only once; ungrouped objects are
					// listed on their own.
					if (geometryGroupCont.Count > 0)
					{
						IGeometryGroup grp = getObjectGroup(geomEntry.GUID, geometryGroupCont);
						if (grp != null)
						{
                            if (!groupList.Contains(grp))
                            {
								groupList.Add(grp);
								addGroupToSelectionData(grp);
							}
						}
                        else
                        {
							addObjectToSelectionData(geomEntry.GUID);
						}
					}
					else
					{
						addObjectToSelectionData(geomEntry.GUID);
					}
				}

			}

			// The dialog is not shown when nothing was collected.
			if (m_categoryNames.Count > 0)
			{
				CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", new Dictionary<string, object>(){
					{"SelectionData", m_categoryNames },
				});

				FireModelPropertyChanged(this, args);
			}
		}
		
		private void addGroupToSelectionData(IGeometryGroup geometryGroup)
        {
			IRootDocumentComm rootDocument = Context.CurrentRootDocument; 
			m_groupCount ++;
			IGeometryComm geomObj = (IGeometryComm)geometryGroup;
			string name = (geomObj).Name;
            HashSet <string> groupMembers = new HashSet <string> ();
			foreach (IGeometryGroup subGroup in geometryGroup.GetAllItems())
			{
				// Items are resolved by their DataPath, and unresolved ones are skipped. Racks and
				// tiles collapse to their parent, ducts to their root duct, and diffusers to the
				// root of their parent duct, or to the plain parent when that parent is not a
				// duct.
				IGeometryComm childObject = rootDocument.FindObject<IGeometryComm>(subGroup.DataPath.Value, Context);
				if (childObject != null)
				{
					if ((childObject) is Rack || (childObject) is Tile)
					{
						childObject = childObject.GetGeometryParent(Context);
					}
					else if (childObject is NewDuct)
					{
						childObject = (childObject as NewDuct).GetRootDuct(childObject as NewDuct, Context);
					}
                    else if( childObject is Diffuser)
                    {
						IGeometryComm parent = childObject.GetGeometryParent(Context);
						NewDuct parentDuct = parent as NewDuct;
						childObject = parentDuct != null ? parentDuct.GetRootDuct(parentDuct, Context) : parent;
					}

					// Members are kept by name, so two racks in the same row add that row only
					// once.
					if (!groupMembers.Contains((childObject).Name))
					{
						groupMembers.Add((childObject).Name);
                    }
                    if (!m_nameGuid.ContainsKey((childObject).Name))
                    {
						m_nameGuid.Add((childObject).Name, (childObject).GUID);
					}
				}

			}
			// Groups are filed under the group's own Type.
			if (m_categoryNames.ContainsKey((geomObj).Type))
			{
				// A later group of the same type sharing a name is not listed again.
				if (!m_categoryNames[(geomObj).Type].ContainsKey(name))
					m_categoryNames[(geomObj).Type].Add(name, groupMembers);
			}
			else
			{
				Dictionary<string, HashSet<string>> defObjects = new Dictionary<string, HashSet<string>>();
				defObjects.Add(name, groupMembers);
				m_categoryNames.Add((geomObj).Type, defObjects);
			}
			// The group's own name is mapped as well, so dialog actions on the group can find it.
			if (!m_nameGuid.ContainsKey(name))
			{
				m_nameGuid.Add(name, geomObj.GUID);
			}
		}

		private void addObjectToSelectionData(string guid)
        {
			ICommBase? tempBaseObject = GeometryDocument.FindObject<ICommBase>(guid, Context);
			if (!(tempBaseObject is IGeometryComm))
				return;
			IGeometryComm geomObj = (IGeometryComm)(tempBaseObject);
			// Applies the same collapsing as addGroupToSelectionData, but tests the Type string
			// instead of the class.
			if (((geomObj).Type) == "Rack" || ((geomObj).Type == "Tile"))
				geomObj = geomObj.GetGeometryParent(Context);
			else if ((geomObj.Type) == "NewDuct")
				geomObj = ((geomObj as NewDuct)).GetRootDuct((geomObj as NewDuct), Context);
			else if (((geomObj).Type) == "Diffuser")
			{
                var parent = geomObj.GetGeometryParent(Context);
                var parentDuct = parent as NewDuct;
                geomObj = parentDuct != null ? parentDuct.GetRootDuct(parentDuct, Context) : parent;

			}
			if (m_categoryNames.ContainsKey((geomObj).Type))
			{
				Dictionary<string, HashSet<string>> defObjects = m_categoryNames[(geomObj).Type];
				// An existing name is left untouched; a duplicate does not replace its entry.
				if (!defObjects.ContainsKey((geomObj).Name))
					defObjects.Add((geomObj).Name, new HashSet<string>());
				if (!m_nameGuid.ContainsKey((geomObj).Name))
					m_nameGuid.Add((geomObj).Name, (geomObj).GUID);
			}
			else
			{
				Dictionary<string, HashSet<string>> defObjects = new Dictionary<string, HashSet<string>>();
				defObjects.Add((geomObj).Name, new HashSet<string>());
				m_categoryNames.Add((geomObj).Type, defObjects);
				if (!m_nameGuid.ContainsKey((geomObj).Name))
					m_nameGuid.Add((geomObj).Name, (geomObj).GUID);
			}
		}

		private IGeometryGroup getObjectGroup(string guid, IContainerComm groupContainer)
        {
			// Returns null for a null or empty container.
			if (groupContainer == null || groupContainer.Count <= 0)
				return null;
			IGeometryGroup foundData = null;
			// The first group that contains the GUID is returned.
			foreach (IGeometryGroup geometryGroup in groupContainer)
			{
				if (geometryGroup.ContainsItem(guid))
				{
					foundData = geometryGroup;
					break;
				}
			}
			return foundData;

		}
	}

}
