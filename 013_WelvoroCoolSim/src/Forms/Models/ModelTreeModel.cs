/*
 * Turns the current graphics selection into a two-level name tree for a dialog, then maps names
 * picked in that tree back to objects. On Load, populateSelectionData walks each selected object
 * and files it either under its geometry group or as a loose entry. It fills m_categoryNames and
 * m_nameGuid, and fires "UpdateAndShowDialog" when anything was found. Commands from the view then
 * arrive through HandleCommandEvent. "OpenEditor" resolves a name to a GUID and opens an editor,
 * and "UpdateSelection" selects or deselects the matching objects in the viewport. Both read
 * m_nameGuid, so populateSelectionData must have run first.
 */
using System;
using System.Collections.Generic;
using System.Windows.Media;
using GeometryGroup = Welvoro.CoolSim.Comms.GeometryGroup;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.ViewSpecs;
using Welvoro.Comm.Graphics.Interfaces;

using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
 class ModelTreeModel : ModelBase
    {
        /// <summary>
        /// Viewport that select and deselect events are fired on; the constructor always assigns
        /// it, so it is non-null afterwards.
        /// </summary>
        private Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec m_graphicsViewPort;

        /// <summary>
        /// Category type, then entry name, then member names. A group entry is "Group_N" with the
        /// names its members map to; a loose object is its own entry with an empty set.
        /// </summary>
        private Dictionary<string, Dictionary<string, HashSet<string>>> m_categoryNames;
        /// <summary>
        /// Name to GUID for every tree entry, including "Group_N" entries; for a duplicate name the
        /// first GUID added is kept.
        /// </summary>
        private Dictionary<string, string> m_nameGuid;

        /// <summary>
        /// Never reset in populateSelectionData, so group numbers keep rising across repeated loads
        /// on the same model.
        /// </summary>
        private int m_groupCount;

        public ModelTreeModel(ICommContext context) : base(context)
        {
            // Takes the shared viewport from the context only when it has the expected type;
            // otherwise a new spec is used, so later Fire calls have a target.
            object viewPort = Context.GetDataItem("GraphicsViewPort");
            if (viewPort  != null && viewPort is Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec)          
            {
                m_graphicsViewPort = viewPort as Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec;
            }
            else m_graphicsViewPort = new Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec();
        }

        #region Model Inherritance
        /// <summary>
        /// Dispatches view commands by name; names other than the two below are ignored.
        /// </summary>
        public override void HandleCommandEvent(Welvoro.CoolSim.Forms.Controllers.IView sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            string cmdName= args.CommandName;
            switch (cmdName)
            {
                case "OpenEditor": openEditor(args); break;
                case "UpdateSelection": updateSelection(args.Data);break;
            }
        }
        /// <summary>
        /// The guard always passes after construction, so every Load rebuilds the tree.
        /// </summary>
        public override void Load()
        {
            if (m_graphicsViewPort!= null)
                populateSelectionData();
        }
        #endregion Model Inherritance
        private void populateSelectionData()
        {
            // Both maps are recreated here, so the tree reflects only the current selection.
            m_categoryNames = new Dictionary<string, Dictionary<string, HashSet<string>>>();
            m_nameGuid = new Dictionary<string, string>();

            Dictionary<string, List<IDocumentComm>> selectDict = GeometryDocument.GetSelections("Graphics", Context);
            // Uses the first group container found; an empty result makes the [0] index throw.
            IContainerComm groupContainer = (IContainerComm)GeometryDocument.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            List<IGeometryGroup> processedGroupsList = new List<IGeometryGroup>();

            foreach (string type in selectDict.Keys)
            {
                foreach (IDocumentComm geomObj in selectDict[type])
                {
                    // With no groups defined, each object goes straight in as a loose entry and
                    // the group lookup is skipped.
                    if (groupContainer.Count > 0)
                    {
                        IGeometryGroup geomGroup = getObjectGroup(geomObj.GUID, groupContainer);
                        if (geomGroup != null)
                        {
                            // A group reached through several selected members is added only once,
                            // as a single Group_N entry.
                            if (!processedGroupsList.Contains(geomGroup))
                            {
                                processedGroupsList.Add(geomGroup);
                                addGroupToSelectionData(geomGroup);
                            }
                        }
                        else
                        {
                            addObjectToSelectionData(geomObj.GUID);
                        }
                    }
                    else addObjectToSelectionData(geomObj.GUID);
                }
            }

            // An empty selection fires nothing, so the dialog only appears when there is something
            // to list.
            if (m_categoryNames.Count > 0)
            {
                CommandEventArgs args = CreateCommandEventArgs("UpdateAndShowDialog", new Dictionary<string, object> { { "SelectionData", m_categoryNames } });
                FireModelPropertyChanged(this, args);
            }
        }

        /// <summary>
        /// Linear scan that returns the first group containing the GUID, or null; an object in two
        /// groups is filed under the first.
        /// </summary>
        private IGeometryGroup getObjectGroup(string guid, IContainerComm groupContainer)
        {
            if (groupContainer == null || groupContainer.Count <= 0) return null;
            IGeometryGroup geomGroup = null;

            foreach (IGeometryGroup group in groupContainer)
            {
                if (group.ContainsItem(guid))
                {
                    geomGroup = group;
                    break;
                }
            }

            return geomGroup;
        }

        private void addGroupToSelectionData(IGeometryGroup geometryGroup)
        {
            IRootDocumentComm rootDocument = Context.CurrentRootDocument;

            // Incremented before the name is built, so the first group in a fresh model is
            // "Group_1".
            m_groupCount++;
            IGeometryComm group = (IGeometryComm)geometryGroup;
            string groupName = "Group_" + m_groupCount.ToString();
            HashSet<string> namesSet = new HashSet<string>();

            // Each item's DataPath.Value is used as the lookup key, the same value
            // doMultipleSelection collects for a group's members.
            foreach (IGeometryGroup obj in geometryGroup.GetAllItems())
            {
                IGeometryComm geometryObject = rootDocument.FindObject<IGeometryComm>(obj.DataPath.Value, Context);

                if (geometryObject != null)
                {
                    // Maps each part to the object the tree shows for it. Racks and tiles map to
                    // their geometry parent, and ducts map to their root duct. This is the same
                    // mapping addObjectToSelectionData uses, so group members and loose objects
                    // get matching names.
                    if (geometryObject is Rack || geometryObject is Tile)
                        geometryObject = geometryObject.GetGeometryParent(Context);
                    else if (geometryObject is NewDuct)
                        geometryObject = (geometryObject as NewDuct).GetRootDuct(geometryObject as NewDuct, Context);
                    else if (geometryObject is Diffuser)
                    {
                        // A diffuser that does not sit under a NewDuct is listed under its geometry
                        // parent, the part the clone dialog copies for it.
                        IGeometryComm parent = geometryObject.GetGeometryParent(Context);
                        NewDuct duct = parent as NewDuct;
                        geometryObject = duct != null ? duct.GetRootDuct(duct, Context) : parent;
                    }

                    // Several members that map to the same parent appear once in the group's set.
                    if (!namesSet.Contains(geometryObject.Name)) namesSet.Add(geometryObject.Name);
                    if (!m_nameGuid.ContainsKey(geometryObject.Name)) m_nameGuid.Add(geometryObject.Name, geometryObject.GUID);
                }
            }

            // Groups are categorised by the group's own Type; the rising counter keeps each
            // groupName unique, so Add cannot collide here.
            if (m_categoryNames.ContainsKey(group.Type))
                m_categoryNames[group.Type].Add(groupName, namesSet);
            else
            {
                Dictionary<string, HashSet<string>> innerDict = new Dictionary<string, HashSet<string>>();
                innerDict.Add(groupName, namesSet);
                m_categoryNames.Add(group.Type, innerDict);
            }
            // Maps the group name to the group's own GUID so openEditor and doSelection can
            // resolve it.
            if (!m_nameGuid.ContainsKey(groupName)) m_nameGuid.Add(groupName, group.GUID);
        }

        private void addObjectToSelectionData(string guid)
        {
            ICommBase obj = GeometryDocument.FindObject<ICommBase>(guid, Context);

            // Objects that are not geometry are left out of the tree.
            if (!(obj is IGeometryComm)) return;

            IGeometryComm geomObj = (IGeometryComm)obj;

            // The same part-to-parent mapping as in addGroupToSelectionData, chosen here by Type
            // string rather than by class.
            if (geomObj.Type == "Rack" || geomObj.Type == "Tile") geomObj = geomObj.GetGeometryParent(Context);
            else if (geomObj.Type == "NewDuct") geomObj = (geomObj as NewDuct).GetRootDuct(geomObj as NewDuct, Context);
            else if (geomObj.Type == "Diffuser")
            {
                IGeometryComm parent = geomObj.GetGeometryParent(Context);
                NewDuct duct = parent as NewDuct;
                geomObj = duct != null ? duct.GetRootDuct(duct, Context) : parent;
            }

            // A loose object's entry keeps an empty set, so it shows as a leaf under its type.
            if (m_categoryNames.ContainsKey(geomObj.Type))
            {
                Dictionary<string, HashSet<string>> namesDict = m_categoryNames[geomObj.Type];
                // Several selected parts with the same parent collapse into one entry.
                if (!namesDict.ContainsKey(geomObj.Name)) namesDict.Add(geomObj.Name, new HashSet<string>());
                if (!m_nameGuid.ContainsKey(geomObj.Name)) m_nameGuid.Add(geomObj.Name, geomObj.GUID);
            }
            else
            {
                Dictionary<string, HashSet<string>> namesDict = new Dictionary<string, HashSet<string>>();
                namesDict.Add(geomObj.Name, new HashSet<string>());
                m_categoryNames.Add(geomObj.Type, namesDict);
                if (!m_nameGuid.ContainsKey(geomObj.Name)) m_nameGuid.Add(geomObj.Name, geomObj.GUID);
            }
        }

        private void openEditor(Welvoro.Comm.Commands.CommandEventArgs args)
        {
            // Acts only when the selected name arrives as a StringBuilder; its text is the
            // m_nameGuid key.
            if (args.Data.ContainsKey("SelectedObjectName") && args.Data["SelectedObjectName"] is System.Text.StringBuilder)
            {
                // The indexer throws if the name is not in the map.
                string guid = m_nameGuid[args.Data["SelectedObjectName"].ToString()];
                IRootDocumentComm rootDocument = Context.CurrentRootDocument;
                IGeometryDocument geomDoc = (IGeometryDocument)rootDocument;
                IGeometryComm geomObj = rootDocument.FindObject<IGeometryComm>(guid, Context);
                // Plain geometry opens in the "GraphicsEngine" editor taken from the application
                // container; groups are edited through EditGroupCommand instead.
                if (geomObj != null && !(geomObj is GeometryGroup))
                {
                    ((Welvoro.Comm.Graphics.Setup.GraphicsComm)((Welvoro.Comm.Base.IContainerComm)(Context.CurrentApplication)["GraphicsEngine"])).OpenEditor(geomDoc, geomObj, Context);
                }
                else if (geomObj is GeometryGroup)
                {
                    // DataPath and TargetPaths both point at the group's GUID.
                    CommandBase command = new Welvoro.CoolSim.Commands.EditGroupCommand
                    {
                        Name = "Edit Group",
                        ForObjectType = geomObj.FullType,
                        DataPath = geomObj.GUID,
                        TargetPaths = geomObj.GUID
                    };
                    command.Run(null, args);
                }
            }
        }

        private void updateSelection(Dictionary<string, object> data)
        {
            // Returns silently unless both keys are present with the expected types.
            if (!data.ContainsKey("SelectionList") || !(data["SelectionList"] is List<string>) || !data.ContainsKey("SelectionState") || !(data["SelectionState"] is bool))
                return;

            List<string> selectionList = data["SelectionList"] as List<string>;
            bool selectionState = (bool)data["SelectionState"];

            if (selectionList != null)
            {
                // One name goes through doSelection, which expands composites itself; two or more
                // go to the list overload; an empty list does nothing.
                if (selectionList.Count == 1)
                {
                    doSelection(selectionList[0], selectionState);
                }
                else if (selectionList.Count > 1)
                {
                    doMultipleSelection(selectionList, selectionState);
                }
            }
        }

        private void doSelection(string name, bool selectionState)
        {
            // Names not in the map are ignored.
            if (m_graphicsViewPort != null && m_nameGuid.ContainsKey(name))
            {
                IGeometryDocument geomDoc = GeometryDocument;
                ICommBase obj = geomDoc.FindObject<ICommBase>(m_nameGuid[name], Context);
                IGeometryComm geomComm = obj as IGeometryComm;

                // Groups, rows and ducts go through the list path so their members are selected
                // instead of only the container.
                if (geomComm is IGeometryGroup || geomComm is RackRow || geomComm is TileRow || geomComm is NewDuct)
                {
                    List<IGeometryComm> geomList = new List<IGeometryComm>();
                    geomList.Add(geomComm);
                    doMultipleSelection(geomList, selectionState);
                }
                else
                {
                    // A single object is added to the selection or removed from it by GUID.
                    if (selectionState) m_graphicsViewPort.FireSelectAddGraphicsObject(m_nameGuid[name], true);
                    else m_graphicsViewPort.FireDeselectGraphicsObject(m_nameGuid[name], true);
                }
            }
        }

        private void doMultipleSelection(List<string> selectionNames, bool selectionState)
        {
            List<IGeometryComm> geomCommList = new List<IGeometryComm>();

            foreach (string name in selectionNames)
            {
                IGeometryDocument geomDoc = GeometryDocument;
                // Unlike doSelection, this indexes the map directly, so an unknown name throws.
                ICommBase obj = geomDoc.FindObject<ICommBase>(m_nameGuid[name], Context);

                if (obj is IGeometryComm)
                {
                    IGeometryComm geomComm = obj as IGeometryComm;
                    geomCommList.Add(geomComm);
                }
            }

            doMultipleSelection(geomCommList, selectionState);
        }

        /// <summary>
        /// Expands each object into GUIDs and sends them in one select or deselect call. A group
        /// yields its members' data paths, and a rack or tile row yields its direct geometry
        /// children without the row itself. A NewDuct yields its own GUID plus all descendants, and
        /// anything else yields its own GUID. Duplicates are not removed.
        /// </summary>
        private void doMultipleSelection(List<IGeometryComm> geomCommList, bool selectionState)
        {
            List<string> guidList = new List<string>();

            foreach (IGeometryComm geomComm in geomCommList)
            {
                if (geomComm is IGeometryGroup)
                {
                    foreach (IGeometryGroup obj in (geomComm as IGeometryGroup).GetAllItems())
                    {
                        guidList.Add(obj.DataPath.Value);
                    }
                }
                else if (geomComm is RackRow || geomComm is TileRow)
                {
                    foreach (IGeometryComm obj in geomComm.GetGeometryChildren<IGeometryComm>(Context))
                    {
                        guidList.Add(obj.GUID);
                    }
                }
                else  if(geomComm is NewDuct)
                {
                    List<IGeometryComm> childList = geomComm.GetAllGeometryChildren(Context);
                   
                        guidList.Add(geomComm.GUID);
                    
                    foreach (IGeometryComm obj in childList)
                    {
                        guidList.Add(obj.GUID);
                    }
                }
                else guidList.Add(geomComm.GUID);
            }

            if (selectionState) m_graphicsViewPort.FireSelectMultipleGraphicsObject(guidList, true);
            else m_graphicsViewPort.FireDeselectMultipleGraphicsObject(guidList, true);
        }
    }
}
