using System;
using System.Collections.Generic;
using System.Linq;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Comms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Setup;
using Welvoro.Comm.Extensions;
using Welvoro.Graphics.Base;
namespace Welvoro.CoolSim.Extensions
{
    public class PositioningManager
    {
        //MasterObject is the Last Selected PDE object
        private IGeometryComm m_masterObject = null;
        //used to store the extents of master object
        private BoundingBoxComm m_masterBound = new BoundingBoxComm();
        //list of objects that are to be refreshed
        private List<IGeometryComm> m_objetcsToRefresh = new List<IGeometryComm>();
        //CommContext from Window/Page
        private ICommContext m_context = null;
        //Current Align Face
        private AlignFaces m_alignFace;
        //Current Axis Direction
        private AxisDirection m_axisDirection;
        /// <summary>
        /// Method to Align the PDE objects 
        /// </summary>
        /// <param name="masterObject">Last Selected PDE object</param>
        /// <param name="alignFace">Align Face</param>
        /// <param name="context">Window/Page commcontext</param>
        public void AlignSelectedObjects(IGeometryComm masterObject, AlignFaces alignFace, ICommContext context)
        {
            m_context = context;
            m_alignFace = alignFace;
            m_masterObject = masterObject;
            //setting the master object bounds
            this.setMasterObjectBounds();
            //get all the selected object in a list
            List<IGeometryComm> selObjects = this.getAllSelectedObjects();

            // The undo snapshot is taken before the count check, so a selection of only one object
            // still gets snapshotted even though nothing is moved.
            this.SnapTheComponetForUndo(selObjects, context);

            //If there is only 1 object selected return
            if (selObjects.Count < 2)
                return;
            // m_masterObject has by now been replaced by setMasterObjectBounds with the owning
            // group, row or root duct. Removing it here is what keeps the reference object from
            // being moved against itself.
            selObjects.Remove(m_masterObject);
            //Aligning each object based on the selected face
            foreach (IGeometryComm obj in selObjects)
            {
                alignObject(obj);
                // Auto-snap and preference snapping are switched off only for the Repair call.
                // This keeps Repair from snapping the object away from the position just computed.
                // The caller's flags are restored afterwards.
                var autoSnap = obj.IsAutoSnap;
                var PrefSnap = obj.UsePreferencesForSnap;
                obj.IsAutoSnap = false;
                obj.UsePreferencesForSnap = false;
                obj.Repair(this.m_context);
                obj.IsAutoSnap = autoSnap;
                obj.UsePreferencesForSnap = PrefSnap;
            }
            // This removes the masterObject argument as passed in, not the resolved
            // m_masterObject. If the master was resolved to a parent, that parent can stay in the
            // refresh list.
            this.m_objetcsToRefresh.Remove(masterObject);
            this.refreshObjetcs();
        }
        public void CloseGapsBetweenSelectedObjects(IGeometryComm masterObject, AxisDirection alongAxis, ICommContext context)
        {
            m_context = context;
            m_axisDirection = alongAxis;
            m_masterObject = masterObject;
            //setting the master object bounds
            this.setMasterObjectBounds();
            //get all the selected object in a list
            List<IGeometryComm> selObjects = this.getAllSelectedObjects();

            // As with aligning, the snapshot happens before the single-object early return.
            this.SnapTheComponetForUndo(selObjects, context);
            //If there is only 1 object selected return
            if (selObjects.Count < 2)
                return;
            // After this, selObjects holds only the objects to move. Every object that is not on
            // the min side goes to the max side.
            selObjects.Remove(m_masterObject);
            //List that contains objects which are on the negative/exterior side based on the axis direction
            List<IGeometryComm> minSideObjects = this.getminSideObjects(selObjects);
            //List that contains objects which are on the positive/interior side based on the axis direction
            List<IGeometryComm> maxSideObjects = new List<IGeometryComm>();
            //adding the objects which are not in the minSideObjects List to the maxSideObjects List
            foreach (IGeometryComm obj in selObjects)
            {
                // Contains is a linear search, so splitting the list is O(n²) in the number of
                // selected objects. This is fine for typical selection sizes.
                if (!minSideObjects.Contains(obj))
                {
                    maxSideObjects.Add(obj);
                }
            }
            //Sorting the objects from master object in decemental order
            this.sortMinSideObjects(minSideObjects);
            //Sorting the objects from master object in incremental order
            this.sortMaxSideObjects(maxSideObjects);
            // Storing the translation and size of all Objects
            foreach (IGeometryComm gei in selObjects)
            {
                // Current translation and size are recorded on each object before any move is made
                // along the axis.
                gei.OldTranslation.X.Value = gei.Transform.Translation.X.Value;
                gei.OldTranslation.Y.Value = gei.Transform.Translation.Y.Value;
                gei.OldTranslation.Z.Value = gei.Transform.Translation.Z.Value;
                gei.OldSize.X.Value = gei.Size.X.Value;
                gei.OldSize.Y.Value = gei.Size.Y.Value;
                gei.OldSize.Z.Value = gei.Size.Z.Value;
            }
            //Function which does the gap close on min side Objects within the list
            this.closeMinSideGaps(minSideObjects);
            //Function which does the gap close on max side Objects
            this.closeMaxSideGaps(maxSideObjects);
            // Refreshing the child objects and objects
            foreach (IGeometryComm geo in selObjects)
            {
                // Containers need their children moved to follow the new container translation
                // before Repair runs.
                if (geo is RackRow || geo is TileRow || geo is IGeometryGroup)
                {
                    geo.RefreshChildLocations(this.m_context);
                }
                // Snapping is suspended during Repair for the same reason as in aligning, so the
                // closed positions are not snapped away.
                var autoSnap = geo.IsAutoSnap;
                var PrefSnap = geo.UsePreferencesForSnap;
                geo.IsAutoSnap = false;
                geo.UsePreferencesForSnap = false;
                geo.Repair(this.m_context);
                geo.IsAutoSnap = autoSnap;
                geo.UsePreferencesForSnap = PrefSnap;
            }
            this.m_objetcsToRefresh.Remove(masterObject);
            this.refreshObjetcs();
        }

        /// <summary>
        /// Function which decides on the align extent and executes align of objects based on their instance
        /// </summary>
        /// <param name="objectToAlign">Object which has to be aligned</param>
        private void alignObject(IGeometryComm objectToAlign)
        {
            //Getting the align extent
            double alignExtent = this.getAlignExtent(objectToAlign);
            // Groups and row or duct containers both take the container path, which also moves
            // their children.
            if (objectToAlign is IGeometryGroup)
            {
                this.alignContainer(objectToAlign, alignExtent);
            }
            else if (objectToAlign is RackRow || objectToAlign is TileRow || objectToAlign is NewDuct)
            {
                this.alignContainer(objectToAlign, alignExtent);
            }
            else
            {
                this.alignCommonObject(objectToAlign, alignExtent);
            }
        }
        /// <summary>
        /// Function to Align container. 
        /// It also refreshes the child items which are inside containers
        /// </summary>
        /// <param name="objectToAlign">Object which has to be aligned</param>
        /// <param name="alignExtent">Distance by which the object has to moved</param>
        private void alignContainer(IGeometryComm objectToAlign, double alignExtent)
        {
            //Taking back up of older translation for undo operation
            objectToAlign.OldTranslation.X.Value = objectToAlign.Transform.Translation.X.Value;
            objectToAlign.OldTranslation.Y.Value = objectToAlign.Transform.Translation.Y.Value;
            objectToAlign.OldTranslation.Z.Value = objectToAlign.Transform.Translation.Z.Value;
            this.alignCommonObject(objectToAlign, alignExtent);
            // Children are refreshed after the container moves, so they end up at the container's
            // new offset.
            objectToAlign.RefreshChildLocations(this.m_context);
        }
        /// <summary>
        /// Function to Align Objects 
        /// </summary>
        /// <param name="objectToAlign">Object which has to be aligned</param>
        /// <param name="alignExtent">Distance by which the object has to moved</param>
        private void alignCommonObject(IGeometryComm objectToAlign, double alignExtent)
        {
            // Each axis align and its matching face align move along the same coordinate. Only the
            // extent computation tells them apart: max corners are used for the axes and min
            // corners for the faces.
            switch (this.m_alignFace)
            {
                // An AlignFaces value not listed here leaves the object unmoved.
                case AlignFaces.Back:
                case AlignFaces.Front:
                    objectToAlign.Transform.Translation.X.Value += alignExtent;
                    break;
                case AlignFaces.Bottom:
                case AlignFaces.Top:
                    objectToAlign.Transform.Translation.Y.Value += alignExtent;
                    break;
                case AlignFaces.Left:
                case AlignFaces.Right:
                    objectToAlign.Transform.Translation.Z.Value += alignExtent;
                    break;
            }
        }
        /// <summary>
        /// Function to calculate and returns the Align Extent
        /// </summary>
        /// <param name="objectToAlign">Object which has to be aligned</param>
        /// <returns>Align Extent</returns>
        private double getAlignExtent(IGeometryComm objectToAlign)
        {
            CBTuple<DoubleTriple> bounds = objectToAlign.GetBounds(m_context);
            // An unlisted face gives an extent of 0, which is a no-op move.
            double alignExtent = 0d;
            switch (this.m_alignFace)
            {
                // The Back, Bottom and Left cases line up maximum faces. For example, a master max X of 10
                // and an object max X of 7 give +3, so the object's max face lands on 10.
                case AlignFaces.Back:
                    alignExtent = (m_masterBound.MaxCorner.X.Value - bounds.Second.X);
                    break;
                case AlignFaces.Bottom:
                    alignExtent = (m_masterBound.MaxCorner.Y.Value - bounds.Second.Y);
                    break;
                case AlignFaces.Left:
                    alignExtent = (m_masterBound.MaxCorner.Z.Value - bounds.Second.Z);
                    break;

                // The face cases line up minimum faces. For example, a master min X of 2 and an
                // object min X of 5 give -3.
                case AlignFaces.Front:
                    alignExtent = (m_masterBound.MinCorner.X.Value - bounds.First.X);
                    break;
                case AlignFaces.Top:
                    alignExtent = (m_masterBound.MinCorner.Y.Value - bounds.First.Y);
                    break;
                case AlignFaces.Right:
                    alignExtent = (m_masterBound.MinCorner.Z.Value - bounds.First.Z);
                    break;
            }
            return alignExtent;
        }
        /// <summary>
        /// Function to move the objects which are the Positive side of master object along the axis direction
        /// such that there will be no gap between Master and any other objects
        /// </summary>
        /// <param name="maxSideObjects">List of objects with are interior to Master Object</param>
        private void closeMaxSideGaps(List<IGeometryComm> maxSideObjects)
        {
            //used to set the reference object
            IGeometryComm refObject = m_masterObject;
            foreach (IGeometryComm geo in maxSideObjects)
            {
                // The reference bounds are read after the previous object's move. This relies on
                // GetBounds reflecting the translation set on the previous pass.
                CBTuple<DoubleTriple> prevBounds = refObject.GetBounds(m_context);
                CBTuple<DoubleTriple> currBounds = geo.GetBounds(m_context);
                switch (this.m_axisDirection)
                {
                    // Positive and negative axis directions are handled the same way. Only the
                    // axis matters, not its sign.
                    case AxisDirection.X:
                    case AxisDirection.NegativeX:
                        // Moves the object's min face onto the reference's max face. For example,
                        // a reference max of 5 and an object min of 8 give -3, closing a gap of 3.
                        // Overlaps are pushed apart the same way.
                        geo.Transform.Translation.X.Value += (prevBounds.Second.X - currBounds.First.X);
                        break;
                    case AxisDirection.Y:
                    case AxisDirection.NegativeY:
                        geo.Transform.Translation.Y.Value += (prevBounds.Second.Y - currBounds.First.Y);
                        break;
                    case AxisDirection.Z:
                    case AxisDirection.NegativeZ:
                        geo.Transform.Translation.Z.Value += (prevBounds.Second.Z - currBounds.First.Z);
                        break;
                }
                refObject = geo;
            }
        }
        /// <summary>
        /// Function to move the objects which are the negative side of master object along the axis direction
        /// such that there will be no gap between Master and any other objects
        /// </summary>
        /// <param name="minSideObjects">List of objects with are exterior to Master Object</param>
        private void closeMinSideGaps(List<IGeometryComm> minSideObjects)
        {
            //used to set the reference object
            IGeometryComm refObject = m_masterObject;
            foreach (IGeometryComm geo in minSideObjects)
            {
                CBTuple<DoubleTriple> prevBounds = refObject.GetBounds(m_context);
                CBTuple<DoubleTriple> currBounds = geo.GetBounds(m_context);
                switch (this.m_axisDirection)
                {
                    case AxisDirection.X:
                    case AxisDirection.NegativeX:
                        // Moves the object's max face onto the reference's min face. For example,
                        // a reference min of 0 and an object max of -4 give +4.
                        geo.Transform.Translation.X.Value += (prevBounds.First.X - currBounds.Second.X);
                        break;
                    case AxisDirection.Y:
                    case AxisDirection.NegativeY:
                        geo.Transform.Translation.Y.Value += (prevBounds.First.Y - currBounds.Second.Y);
                        break;
                    case AxisDirection.Z:
                    case AxisDirection.NegativeZ:
                        geo.Transform.Translation.Z.Value += (prevBounds.First.Z - currBounds.Second.Z);
                        break;
                }
                refObject = geo;
            }
        }
        /// <summary>
        /// Function to Get all the objects which are placed on the Minimum side based on the axis direction
        /// In the function minimum side ment that the object's maximum of the min bound coordinate is located 
        /// closer to the minimum bound of master object
        /// </summary>
        /// <param name="selectedObjects">List of all the selected objects</param>
        /// <returns>List of objects placed on the minimum side</returns>
        private List<IGeometryComm> getminSideObjects(List<IGeometryComm> selectedObjects)
        {
            //List to which contains the objects which are placed at Negative side
            List<IGeometryComm> minSideObjects = new List<IGeometryComm>();
            //gets the negative side objects based on the axis direction
            switch (this.m_axisDirection)
            {
                case AxisDirection.X:
                case AxisDirection.NegativeX:
                    foreach (IGeometryComm geo in selectedObjects)
                    {
                        CBTuple<DoubleTriple> bounds = geo.GetBounds(this.m_context);
                        //If the max of object is less than min of master object 
                        if (bounds.Second.X < m_masterBound.MinCorner.X.Value)
                        {
                            minSideObjects.Add(geo);
                        }
                        //if the max of object is greater than min of master object and min of object is 
                        //less than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.X < m_masterBound.MinCorner.X.Value)
                        {
                            double distToMin = Math.Abs(m_masterBound.MinCorner.X.Value - bounds.Second.X);
                            double distToMax = Math.Abs(m_masterBound.MaxCorner.X.Value - bounds.First.X);
                            if (distToMin <= distToMax)
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                        //if the max of object is greater than min of master object and 
                        //min of object is greater than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.X > m_masterBound.MinCorner.X.Value)
                        {
                            if (Math.Abs(m_masterBound.MinCorner.X.Value - bounds.Second.X) <= Math.Abs(m_masterBound.MaxCorner.X.Value - bounds.First.X))
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                    }
                    break;
                case AxisDirection.Y:
                case AxisDirection.NegativeY:
                    foreach (IGeometryComm geo in selectedObjects)
                    {
                        CBTuple<DoubleTriple> bounds = geo.GetBounds(this.m_context);
                        //If the max of object is less than min of master object 
                        if (bounds.Second.Y < m_masterBound.MinCorner.Y.Value)
                        {
                            minSideObjects.Add(geo);
                        }
                        //if the max of object is greater than min of master object and min of object is 
                        //less than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.Y < m_masterBound.MinCorner.Y.Value)
                        {
                            if (Math.Abs(m_masterBound.MinCorner.Y.Value - bounds.Second.Y) <= Math.Abs(m_masterBound.MaxCorner.Y.Value - bounds.First.Y))
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                        //if the max of object is greater than min of master object and 
                        //min of object is greater than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.Y > m_masterBound.MinCorner.Y.Value)
                        {
                            if (Math.Abs(m_masterBound.MinCorner.Y.Value - bounds.Second.Y) <= Math.Abs(m_masterBound.MaxCorner.Y.Value - bounds.First.Y))
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                    }
                    break;
                case AxisDirection.Z:
                case AxisDirection.NegativeZ:
                    foreach (IGeometryComm geo in selectedObjects)
                    {
                        CBTuple<DoubleTriple> bounds = geo.GetBounds(this.m_context);
                        //If the max of object is less than min of master object 
                        if (bounds.Second.Z < m_masterBound.MinCorner.Z.Value)
                        {
                            minSideObjects.Add(geo);
                        }
                        //if the max of object is greater than min of master object and min of object is 
                        //less than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.Z < m_masterBound.MinCorner.Z.Value)
                        {
                            if (Math.Abs(m_masterBound.MinCorner.Z.Value - bounds.Second.Z) <= Math.Abs(m_masterBound.MaxCorner.Z.Value - bounds.First.Z))
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                        //if the max of object is greater than min of master object and 
                        //min of object is greater than min of master then compair their distance 
                        //from maximum and minimum side of master object
                        else if (bounds.First.Z > m_masterBound.MinCorner.Z.Value)
                        {
                            if (Math.Abs(m_masterBound.MinCorner.Z.Value - bounds.Second.Z) <= Math.Abs(m_masterBound.MaxCorner.Z.Value - bounds.First.Z))
                            {
                                minSideObjects.Add(geo);
                            }
                        }
                    }
                    break;
            }
            return minSideObjects;
        }
        /// <summary>
        /// Function to sort the objects placed on the max/interior side based on axis direction and bounds
        /// </summary>
        /// <param name="objectList">List of objects to sort</param>
        private void sortMaxSideObjects(List<IGeometryComm> objectList)
        {
            //Sorting in increment order based on the minimum bounds of objects
            for (int i = 1; i < objectList.Count; i++)
            {
                // After pass i, the last i positions already hold the largest mins.
                for (int j = 0; j < objectList.Count - i; j++)
                {
                    CBTuple<DoubleTriple> currBounds = objectList[j].GetBounds(this.m_context);
                    CBTuple<DoubleTriple> nextBounds = objectList[j + 1].GetBounds(this.m_context);
                    switch (this.m_axisDirection)
                    {
                        case AxisDirection.X:
                        case AxisDirection.NegativeX:
                            if (currBounds.First.X > nextBounds.First.X)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                        case AxisDirection.Y:
                        case AxisDirection.NegativeY:
                            if (currBounds.First.Y > nextBounds.First.Y)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                        case AxisDirection.Z:
                        case AxisDirection.NegativeZ:
                            if (currBounds.First.Z > nextBounds.First.Z)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Function to sort the objects placed on the min/exterior side based on axis direction and bounds
        /// </summary>
        /// <param name="objectList">List of objects to sort</param>
        private void sortMinSideObjects(List<IGeometryComm> objectList)
        {
            //Sorting in decrements order based on the maximum bounds of objects
            for (int i = 1; i < objectList.Count; i++)
            {
                for (int j = 0; j < objectList.Count - i; j++)
                {
                    CBTuple<DoubleTriple> currBounds = objectList[j].GetBounds(this.m_context);
                    CBTuple<DoubleTriple> nextBounds = objectList[j + 1].GetBounds(this.m_context);
                    switch (this.m_axisDirection)
                    {
                        case AxisDirection.X:
                        case AxisDirection.NegativeX:
                            if (currBounds.Second.X < nextBounds.Second.X)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                        case AxisDirection.Y:
                        case AxisDirection.NegativeY:
                            if (currBounds.Second.Y < nextBounds.Second.Y)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                        case AxisDirection.Z:
                        case AxisDirection.NegativeZ:
                            if (currBounds.Second.Z < nextBounds.Second.Z)
                            {
                                IGeometryComm temp = objectList[j];
                                objectList[j] = objectList[j + 1];
                                objectList[j + 1] = temp;
                            }
                            break;
                    }
                }
            }
        }
        /// <summary>
        /// Method to set master object and its bounds
        /// If the last selected object is SequenceRackCabinet or TileArray then assigning its parent 
        /// which is thier master object and updating its bounds
        /// </summary>
        private void setMasterObjectBounds()
        {
            IGeometryComm tempMasterObj = this.m_masterObject;
            // Expects the root document to have at least one GeometryGroupContainer as its first
            // child of that type.
            GeometryGroupContainer geomGrRoot = ((IGeometryDocument)m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GetCommChildrenByType("GeometryGroupContainer", false)[0] as GeometryGroupContainer;
            // If the master belongs to a geometry group, the whole group becomes the reference
            // object.
            if (geomGrRoot.Count > 0)
            {
                foreach (IGeometryGroup geomGr in geomGrRoot)
                {
                    if (geomGr.ContainsItem(this.m_masterObject.GUID))
                    {
                        tempMasterObj = (IGeometryComm)geomGr;
                        break;
                    }
                }
            }
            //If the last selected object is SequenceRackCabinet or TileArray then assigning its parent 
            //which is thier master object and updating its bounds
            if (tempMasterObj == this.m_masterObject && (this.m_masterObject is Rack || this.m_masterObject is Tile))
            {
                tempMasterObj = this.m_masterObject.GetGeometryParent(this.m_context);
                // Bounds are updated before being read, so the parent's extents take in all of its
                // children.
                tempMasterObj.UpdateBounds(this.m_context);
            }
            else if (this.m_masterObject is NewDuct)
            {
                NewDuct tempDuct = this.m_masterObject as NewDuct;
                // A duct segment is replaced by its root duct, so the whole duct run is the
                // reference.
                tempMasterObj = tempDuct.GetRootDuct(tempDuct, this.m_context);
            }
            CBTuple<DoubleTriple> masterBounds = tempMasterObj.GetBounds(this.m_context);
            // Bounds are copied value by value into the field instead of keeping the returned
            // tuple.
            m_masterBound.MinCorner.X.Value = masterBounds.First.X;
            m_masterBound.MinCorner.Y.Value = masterBounds.First.Y;
            m_masterBound.MinCorner.Z.Value = masterBounds.First.Z;
            m_masterBound.MaxCorner.X.Value = masterBounds.Second.X;
            m_masterBound.MaxCorner.Y.Value = masterBounds.Second.Y;
            m_masterBound.MaxCorner.Z.Value = masterBounds.Second.Z;
            // From here on, m_masterObject is the resolved top-level object, not necessarily the
            // one the caller passed.
            this.m_masterObject = tempMasterObj;
        }
        /// <summary>
        /// function to get all the selected objects which at the top most possible level
        /// if any child object is selected then it take the parent of that child object.
        /// </summary>
        /// <returns>List of Selected Objects</returns>
        private List<IGeometryComm> getAllSelectedObjects()
        {
            List<IGeometryComm> selObjects = new List<IGeometryComm>();
            IGeometryDocument rootDoc = m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument as IGeometryDocument;
            ISelectionComm selection = rootDoc.GetSelection("Graphics", true, m_context);
            // Read from the same container that setMasterObjectBounds uses, so group membership is
            // decided the same way for the master and the selection.
            GeometryGroupContainer geomGrRoot = rootDoc.GetCommChildrenByType("GeometryGroupContainer", false)[0] as GeometryGroupContainer;
            foreach (ISelectionComm selComList in selection.GetCommChildren<ISelectionComm>(false))
            {
                ICommBase selCom = rootDoc.FindObject<ICommBase>(selComList.DataPath, m_context);
                if (geomGrRoot.Count > 0)
                {
                    Boolean isExists = false;
                    foreach (IGeometryGroup geomGr in geomGrRoot)
                    {
                        // Membership is checked by DataPath here, while the master check uses
                        // GUID.
                        if (geomGr.ContainsItem(selComList.DataPath))
                        {
                            isExists = true;
                            IGeometryComm tempSelComObj = geomGr as IGeometryComm;
                            if (!selObjects.Contains(tempSelComObj))
                            {
                                selObjects.Add(tempSelComObj);
                            }
                            // For a grouped item, the item itself is queued for refresh, not its
                            // group.
                            if (!m_objetcsToRefresh.Contains((IGeometryComm)selCom))
                            {
                                m_objetcsToRefresh.Add((IGeometryComm)selCom);
                            }
                            break;
                        }
                    }
                    if (!isExists)
                    {
                        if (selCom is Rack || selCom is Tile)
                        {
                            IGeometryComm tempParent = (selCom as IGeometryComm).GetGeometryParent(this.m_context);
                            if (!selObjects.Contains(tempParent))
                            {
                                // The parent's bounds are updated only when the parent is first
                                // added in the grouped-document branch. The branch with no groups
                                // does not call UpdateBounds.
                                tempParent.UpdateBounds(this.m_context);
                                selObjects.Add(tempParent);
                            }
                            if (!m_objetcsToRefresh.Contains(tempParent))
                            {
                                m_objetcsToRefresh.Add(tempParent);
                            }
                        }
                        else if (selCom is NewDuct)
                        {
                            NewDuct tempselDuct = ((selCom as NewDuct).GetRootDuct((selCom as NewDuct), this.m_context));
                            if (!selObjects.Contains(tempselDuct))
                            {
                                selObjects.Add(tempselDuct);
                            }
                            if (!m_objetcsToRefresh.Contains(tempselDuct))
                            {
                                m_objetcsToRefresh.Add(tempselDuct);
                            }
                        }
                        else
                        {
                            // In this fallback the item is added without a duplicate check, unlike
                            // the parent and duct branches.
                            selObjects.Add(selCom as IGeometryComm);
                            if (!m_objetcsToRefresh.Contains(selCom as IGeometryComm))
                            {
                                m_objetcsToRefresh.Add(selCom as IGeometryComm);
                            }
                        }
                    }
                }
                else if (selCom is Rack || selCom is Tile)
                {
                    IGeometryComm tempParent = (selCom as IGeometryComm).GetGeometryParent(this.m_context);
                    if (!selObjects.Contains(tempParent))
                    {
                        selObjects.Add(tempParent);
                    }
                    if (!m_objetcsToRefresh.Contains(tempParent))
                    {
                        m_objetcsToRefresh.Add(tempParent);
                    }
                }
                else if (selCom is NewDuct)
                {
                    NewDuct tempselDuct = ((selCom as NewDuct).GetRootDuct((selCom as NewDuct), this.m_context));
                    if (!selObjects.Contains(tempselDuct))
                    {
                        selObjects.Add(tempselDuct);
                    }
                    if (!m_objetcsToRefresh.Contains(tempselDuct))
                    {
                        m_objetcsToRefresh.Add(tempselDuct);
                    }
                }
                else
                {
                    selObjects.Add((IGeometryComm)selCom);
                    if (!m_objetcsToRefresh.Contains((IGeometryComm)selCom))
                    {
                        m_objetcsToRefresh.Add((IGeometryComm)selCom);
                    }
                }
            }
            return selObjects;
        }
        /// <summary>
        /// method to refresh the objects. 
        /// It also refrehses the child item of containers
        /// </summary>
        private void refreshObjetcs()
        {
            GraphicsComm gc = (GraphicsComm)this.m_context.CurrentApplication["GraphicsEngine"];
            // Suspending all views before refreshing each object avoids repainting once per
            // object. The End event must follow, or the views stay suspended.
            gc.FireSimpleEvent("StartSuspendAllGraphicsViews", "");
            foreach (IGeometryComm geo in this.m_objetcsToRefresh)
            {
                geo.RefreshObject(this.m_context);
                // Only row containers refresh their children here. Groups rely on
                // RefreshChildLocations, which was already called.
                if (geo is RackRow || geo is TileRow)
                {
                    foreach (IGeometryComm geoChild in geo.GetAllGeometryChildren(this.m_context))
                    {
                        geoChild.RefreshObject(this.m_context);
                    }
                }
                // The redo snapshot is taken after the object has been moved and refreshed,
                // pairing with the undo snapshot taken before the move.
                this.m_context.CurrentApplication.GetRecycleLibrary().TakeSnapShotToRedu(geo.RootDocument, geo, null, new Dictionary<string, object>(),
                                                                               this.m_context);
            }
            gc.FireSimpleEvent("EndSuspendAllGraphicsViews", "");
            // One invalidate after resuming redraws the combined result once.
            gc.FireSimpleEvent("InvalidateGraphicsView", "");
            ((IGeometryDocument)this.m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument).GraphicsEngine.DeselectAll();
            // Selection is cleared both in the graphics engine and in the document, so the next
            // align starts from a fresh selection.
            this.m_context.CurrentApplication.Session.CurrentContext.CurrentRootDocument.RemoveSelections("Graphics", this.m_context);
        }

        /// <summary>
        /// Takes one undo snapshot per selected top-level object. All of them share a single
        /// UndoReduOperation instance, so the moves of one align or close-gaps call are grouped
        /// under one operation.
        /// </summary>
        private void SnapTheComponetForUndo(List<IGeometryComm> selectedObjects, ICommContext context)
        {
            UndoReduOperation m_undoReduOperation = new UndoReduOperation();
            foreach (IGeometryComm geo in selectedObjects)
            {
                context.CurrentApplication.GetRecycleLibrary().TakeSnapShot(geo.RootDocument, geo, null, 
                                                                   new Dictionary<string, object>(), 
                                                                   context, m_undoReduOperation);
            }
        }
    }
}
