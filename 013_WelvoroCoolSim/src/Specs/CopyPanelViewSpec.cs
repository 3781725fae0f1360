/*
 * Clones the current graphics selection a chosen number of times, shifting each copy by a multiple
 * of user-entered X, Y and Z offsets. When the form is constructed, the selected items are
 * resolved to their enclosing geometry groups where one exists, and their GUIDs are written as
 * comma-separated text to the system clipboard. The paste-state check and the paste routine both
 * read that text back, so the clipboard is the shared state between opening the form and pressing
 * Apply. buildSpec registers temporary comms in the current package to back the input controls,
 * and CloseOut removes them. Apply classifies the placement first, asks for a Yes/No confirmation
 * on overlap or leaving the room, and then duplicates, places, regroups and repairs the objects
 * once per copy.
 */
using System;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Comms;


namespace Welvoro.CoolSim.Specs
{
    /// <summary>
    /// Modal, top-most form with one copies field and three offset fields. The form stays open
    /// after Apply, so Apply can be pressed repeatedly until Close is pressed.
    /// </summary>
    class CopyPanelViewSpec : StandardFormViewSpec
    {
        /// <summary>
        /// Sets the form's appearance and captures the selection right away, so the clipboard holds
        /// the selection as it was when the form was opened, not as it is when Apply is pressed.
        /// </summary>
        public CopyPanelViewSpec()
        {
            FormButtonType = StandardFormButtonType.CancelOk;
            IsModal = true;
            IsTopMost = true;
            Name = "Clone Objects";
            Label = "Clone Objects";
            FormSizeType = StandardFormSizeType.Manual;
            FormType = StandardFormType.NoIcon;
            // Runs before buildSpec and dereferences CurrentContext, so the context must already
            // be available while the constructor runs.
            getSelectedObjects();
        }


        /// <summary>
        /// Package that receives the temporary comms. Each control helper reassigns it, and
        /// CloseOut removes the comms from whatever package it holds last.
        /// </summary>
        private Welvoro.Comm.Containers.IPackageComm m_package;
        /// <summary>
        /// Every comm created for the input controls, kept so CloseOut can remove them again.
        /// buildSpec creates a new list each time it runs.
        /// </summary>
        private List<ICommBase> m_Comms;
        /// <summary>
        /// Offset controls. Their values are read through getDataValueInMeter, so the user may
        /// enter any length unit but the code works in meters.
        /// </summary>
        FloatViewSpec m_XOffset;
        FloatViewSpec m_YOffset;
        FloatViewSpec m_ZOffset;
        /// <summary>
        /// Copy count control backed by an IntegerComm limited to the range 1 to 999999 with a
        /// default of 1.
        /// </summary>
        IntegerViewSpec m_NoOfCopies;

        /// <summary>
        /// Result of getPasteState. OVERLAP and OUTSIDE_ROOM each show a Yes/No dialog before
        /// pasting, while INSIDE_ROOM pastes straight away.
        /// </summary>
        private enum PasteState { OVERLAP, OUTSIDE_ROOM, INSIDE_ROOM }

        /// <summary>
        /// m_oldX and m_oldZ hold the X and Z offsets of the last check that returned INSIDE_ROOM.
        /// getPasteState uses them to treat a repeat of the same offsets as an overlap.
        /// </summary>
        double m_oldX;
        double m_oldY;
        double m_oldZ;

        /// <summary>
        /// Set to true when pasteObjects repairs any clone that is not part of a group. Nothing in
        /// this class resets it.
        /// </summary>
        public static bool isCopied = false;

        /// <summary>
        /// Reacts only to "Pressed" events from buttons and dispatches on the button's Name. Close
        /// removes the temporary comms and closes the form. Apply pastes either directly or after a
        /// confirmation, and the form then stays open.
        /// </summary>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            if (args.CommandName == "Pressed" && sender is ButtonViewSpec)
            {
                if (sender.Name == "CloseButton")
                {
                    CloseOut(args.Context);
                    return;
                }
                if (sender.Name == "ApplyButton")
                {
                    // Reads the offsets and the clipboard to decide whether a confirmation is
                    // needed.
                    PasteState state = getPasteState();
                    switch (state)
                    {


                        case PasteState.OVERLAP:
                            // Both forms are top-most, so this one is hidden while the Yes/No
                            // dialog is open and made visible again once the dialog returns,
                            // whatever the answer.
                            this.Visible = false;


                            ApplicationViewSpec viewSpec = (ApplicationViewSpec)((ApplicationComm)args.Context.CurrentApplication).AppSpec;
                            IStandardFormView dialogSpec = GuiSpecManager.Instance.GetNewMessageDialog("\nObjects are overlaping!" + "\nClick Yes to continue, No to Cancel!", "Clone Objects", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Small, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
                            dialogSpec.FormButtonType = StandardFormButtonType.YesNo;
                            dialogSpec.IsTopMost = true;
                            IContainerComm returnData = viewSpec.OpenDialog(dialogSpec, args.Context);
                            this.Visible = true;
                            // The dialog's result container holds the button pressed under
                            // "DialogClosingResults". Any value other than "Yes" cancels without
                            // pasting.
                            if (((StringComm)returnData["DialogClosingResults"]).Value == "Yes")
                            {
                                pasteObjects();
                            }
                            return;
                        case PasteState.OUTSIDE_ROOM:

                            // Same hide, ask, restore sequence as the overlap case, with a warning
                            // about leaving the room.
                            this.Visible = false;
                            ApplicationViewSpec app = (ApplicationViewSpec)((ApplicationComm)args.Context.CurrentApplication).AppSpec;
                            IStandardFormView dialog = GuiSpecManager.Instance.GetNewMessageDialog("\nObjects are going outside the room! They will be snapped." + "\nClick Yes to continue, No to Cancel!", "Clone Objects", Welvoro.Comm.Gui.Interfaces.StandardFormType.NoIcon, Welvoro.Comm.Gui.Interfaces.StandardFormSizeType.Small, Welvoro.Comm.Gui.Interfaces.StandardFormPositionType.ApplicationCentered, "");
                            dialog.FormButtonType = StandardFormButtonType.YesNo;
                            dialog.IsTopMost = true;
                            IContainerComm receivedData = app.OpenDialog(dialog, args.Context);
                            this.Visible = true;
                            if (((StringComm)receivedData["DialogClosingResults"]).Value == "Yes")
                            {
                                pasteObjects();
                            }
                            return;

                        case PasteState.INSIDE_ROOM:

                            // The whole last copy fits inside the room on X and Z, so no
                            // confirmation is requested.
                            pasteObjects();
                            return;
                    }
                }

            }

        }

        /// <summary>
        /// Rebuilds the whole form from scratch: a bordered input group holding copies, X, Z and Y
        /// in that order, a button row, and a note label. Each input control gets a new backing
        /// comm in the current package.
        /// </summary>
        protected override void buildSpec(ICommContext context)
        {
            // Start and end long-operation events bracket the whole build, and the end event fires
            // only after layout is complete.
            fireStartLongOperationEvent(context);

            // Removes the children of any earlier build so that rebuilding does not stack
            // duplicate controls.
            Clear<IViewSpec>();

            Width = 320;
            Height = 335;

            VerticalLayoutViewSpec verticalLayout = new VerticalLayoutViewSpec();
            verticalLayout.Name = "verticalBaseLayout";
            verticalLayout.Height = -1;
            verticalLayout.Width = -1;
            Add(verticalLayout);
            LineGroupViewSpec dataInputGroup = new LineGroupViewSpec();
            dataInputGroup.Name = "dataInputGroup";
            dataInputGroup.ShowBorder = true;
            dataInputGroup.Label = "";
            dataInputGroup.Height = -1;
            dataInputGroup.Width = -1;
            verticalLayout.Add(dataInputGroup);
            // Must exist before the helpers run, because each helper appends its comm to this
            // list.
            m_Comms = new List<ICommBase>();
            m_NoOfCopies = getIntegerControl("NoOfCopies", "No of Copies", dataInputGroup, context);
            dataInputGroup.Add(m_NoOfCopies);
            m_XOffset = getFloatControl("XOffset", "Distance Along X : ", dataInputGroup, context);
            dataInputGroup.Add(m_XOffset);

            m_ZOffset = getFloatControl("ZOffset", "Distance Along Z : ", dataInputGroup, context);
            dataInputGroup.Add(m_ZOffset);

            m_YOffset = getFloatControl("YOffset", "Distance Along Y : ", dataInputGroup, context);
            m_YOffset.Enabled = true;
            dataInputGroup.Add(m_YOffset);

            LineGroupViewSpec buttonsGroup = new LineGroupViewSpec();
            buttonsGroup.Name = "ButtonsGroup";
            buttonsGroup.ShowBorder = false;
            buttonsGroup.Label = "";
            buttonsGroup.Height = -1;
            buttonsGroup.Width = -1;
            verticalLayout.Add(buttonsGroup);
            HorizontalLayoutViewSpec horizontalLayout = new HorizontalLayoutViewSpec();
            horizontalLayout.Height = -1;
            horizontalLayout.Width = -1;

            ButtonViewSpec okButton = new ButtonViewSpec();
            // HandleCommandEvent matches on these Name strings, so "ApplyButton" and "CloseButton"
            // must stay in step with it.
            okButton.Name = "ApplyButton";
            okButton.BuddyId = GUID;
            okButton.Label = "Apply";

            horizontalLayout.Add(okButton);

            ButtonViewSpec cancelButton = new ButtonViewSpec();
            cancelButton.Name = "CloseButton";
            cancelButton.BuddyId = GUID;
            cancelButton.Label = "Close";

            horizontalLayout.Add(cancelButton);
            buttonsGroup.Add(horizontalLayout);

            LabelViewSpec waitNoteLabel = new LabelViewSpec();
            waitNoteLabel.Label = "Kindly wait a second after inserting a value to update!";
            verticalLayout.Add(waitNoteLabel);

            // Lays out the form only after every child has been added.
            PerformLayout(context, true);
            fireEndLongOperationEvent(context);
        }

        /// <summary>
        /// Removes each temporary comm from m_package before the base close. If buildSpec never
        /// ran, m_Comms is still null at this point.
        /// </summary>
        public override void CloseOut(ICommContext context)
        {
            foreach (ICommBase comm in m_Comms)
                m_package.Remove(comm);
            // Emptying the list means a second CloseOut has nothing left to remove.
            m_Comms.Clear();
            base.CloseOut(context);
        }


        /// <summary>
        /// Creates a Length DoubleComm in the user's preferred length unit, with a value of 0 and a
        /// range of ±999999.99999. It adds the comm to the current package and to m_Comms, then
        /// asks GuiSpecManager for a FloatViewSpec bound to it. The DataPath joins the form path,
        /// the package name and the control name, for example ".../&lt;package&gt;/XOffset", which
        /// ties the view to the comm just added under that name.
        /// </summary>
        FloatViewSpec getFloatControl(string controlName, string controlLabel, IViewSpec parent, ICommContext context)
        {

            string defaultUnits = ((CoolSimApplication)context.CurrentApplication).GetPreferredUnitsForQuantity("Length", context);
            DoubleComm doubleComm = new DoubleComm(0, "Length", defaultUnits);
            doubleComm.Name = controlName;
            doubleComm.RangeMax = 999999.99999;
            doubleComm.RangeMin = -999999.99999;
            doubleComm.Value = 0;
            m_package = context.CurrentApplication.Session.CurrentContext.CurrentPackage;
            m_package.Add(doubleComm);
            m_Comms.Add(doubleComm);
            FloatViewSpec viewSpec = (FloatViewSpec)GuiSpecManager.Instance.GetView(doubleComm, parent);
            viewSpec.CurrentContext = context;
            viewSpec.Units = doubleComm.PreferredUnits;
            // Accepts every unit available for the view's quantity as a comma-joined list.
            // getDataValueInMeter later converts whatever unit was entered back to meters.
            viewSpec.AcceptableUnits = StringUtilities.JoinByComma(context.CurrentMainApplication.GetAllAvailableUnitsForQuanitity(viewSpec.Quantity, context));
            viewSpec.DataPath = DataPath + "/" + m_package.Name + "/" + controlName;
            viewSpec.BuddyId = GUID;
            viewSpec.Label = controlLabel;
            viewSpec.Alignment = AlignmentTypes.CenterMiddle;
            return viewSpec;
        }


        /// <summary>
        /// Same pattern as getFloatControl but without units. RangeMin and the initial Value of 1
        /// give the copy count a lower bound of one copy.
        /// </summary>
        IntegerViewSpec getIntegerControl(string controlName, string controlLabel, IViewSpec parent, ICommContext context)
        {

            IntegerComm integerComm = new IntegerComm(1);
            integerComm.Name = controlName;
            integerComm.RangeMax = 999999;
            integerComm.RangeMin = 1;
            integerComm.Value = 1;
            m_package = context.CurrentApplication.Session.CurrentContext.CurrentPackage;
            m_package.Add(integerComm);
            m_Comms.Add(integerComm);

            IntegerViewSpec viewSpec = (IntegerViewSpec)GuiSpecManager.Instance.GetView(integerComm, parent);
            viewSpec.CurrentContext = context;
            viewSpec.DataPath = DataPath + "/" + m_package.Name + "/" + controlName;
            viewSpec.BuddyId = GUID;
            viewSpec.Label = controlLabel;
            viewSpec.Alignment = AlignmentTypes.CenterMiddle;
            return viewSpec;
        }


        /// <summary>
        /// Collects GUIDs for the "Graphics" selection. A selected item that belongs to a group in
        /// the root's first GeometryGroupContainer contributes its group's GUID, added only once.
        /// Any other item contributes its own GUID, and these are not de-duplicated. For example,
        /// selecting items A and B of group G plus a loose item C gives "G,C".
        /// </summary>
        void getSelectedObjects()
        {
            IRootDocumentComm root = CurrentContext.CurrentRootDocument;
            List<string> guidList = new List<string>();
            Dictionary<string, List<IDocumentComm>> itemsSelected = root.GetSelections("Graphics", CurrentContext);


            // Index 0 throws if the root document has no GeometryGroupContainer child.
            GeometryGroupContainer geometryGroup = (GeometryGroupContainer)root.GetCommChildrenByType("GeometryGroupContainer", false)[0];

            foreach (string key in itemsSelected.Keys)
            {
                foreach (IDocumentComm document in itemsSelected[key])
                {
                    GeometryGroup current = null;
                    foreach (GeometryGroup group in geometryGroup)
                    {
                        // The first group containing the item wins, and the break stops any
                        // further search.
                        if (group.ContainsItem(document.GUID))
                        {
                            current = group;
                            break;
                        }
                    }
                    if (current != null)
                    {
                        if (!guidList.Contains(current.GUID))
                            guidList.Add(current.GUID);
                    }
                    else
                    {
                        guidList.Add(document.GUID);
                    }
                }
            }
            // With an empty selection the clipboard is cleared, so Apply does not work from
            // whatever text the clipboard already held.
            if (guidList.Count > 0)
                Clipboard.SetText(StringUtilities.JoinByComma(guidList), TextDataFormat.Text);
            else
                Clipboard.Clear();
        }


        /// <summary>
        /// Resolves the clipboard GUIDs into the list of geometry to copy, and maps each group
        /// member in realSelectedObjects to its current clone. It computes the center and size of
        /// the originals once. Then, for each copy i from 1 to n, it duplicates each item according
        /// to its kind, moves the pasted set toward center + offset × i, rebuilds the duplicated
        /// groups around the clones and repairs the clones that are not grouped.
        /// </summary>
        void pasteObjects()
        {

            IRootDocumentComm rootDocument = CurrentContext.CurrentRootDocument;
            Dictionary<string, List<IDocumentComm>> oldSelected = rootDocument.GetSelections("Graphics", CurrentContext);
            // The selection is cleared before the objects are resolved and again after the bounds
            // are taken.
            rootDocument.RemoveSelections("Graphics", CurrentContext);
            IGeometryDocument geometryDocument = (IGeometryDocument)rootDocument;
            List<IGeometryComm> selected = new List<IGeometryComm>();
            // Works from the GUID text captured when the form opened rather than from the live
            // selection.
            string guidList = Clipboard.GetText();
            List<GeometryGroup> selectedGroups = new List<GeometryGroup>();
            // Keys are group members taken from the originals. The value is the clone that stands
            // for that member in the current copy, or null until one is assigned. The group
            // rebuild later uses this mapping to repoint group items at the clones.
            Dictionary<IGeometryComm, IGeometryComm> realSelectedObjects = new Dictionary<IGeometryComm, IGeometryComm>();

            foreach (string guid in StringUtilities.SplitByComma(guidList))
            {
                foreach (ICommBase commBase in PathComm.FindObjects(guid, CurrentContext))
                {
                    if (commBase is GeometryGroup)
                    {
                        GeometryGroup group = commBase as GeometryGroup;
                        selectedGroups.Add(group);
                        // Each group item's DataPath resolves to the real object. Items that do
                        // not resolve to geometry are skipped.
                        foreach (GeometryGroup groupItem in group.GetAllItems())
                        {
                            ICommBase itemData = geometryDocument.FindObject<ICommBase>(groupItem.DataPath.Value, CurrentContext);
                            if (itemData is IGeometryComm)
                            {
                                selected.Add((IGeometryComm)itemData);
                                // Dictionary.Add throws if the same object is reached through two
                                // selected groups.
                                realSelectedObjects.Add((IGeometryComm)itemData, null);
                            }
                        }
                    }
                    else if (commBase is IGeometryComm)
                        selected.Add((IGeometryComm)commBase);
                }
            }


            // Taken once from the originals: First is the center and Second is the size. Every
            // copy is positioned relative to this original center. For example, with center X 2.0
            // and an X offset of 1.5 m, copy 3 targets X 6.5.
            Welvoro.Comm.Base.CBTuple<Welvoro.Comm.Utils.DoubleTriple> bounds = NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(selected));

            rootDocument.RemoveSelections("Graphics", CurrentContext);
            geometryDocument.GraphicsEngine.DeselectAll();



            // Maps each parent whose child was selected to the children selected under it in this
            // copy. Its keys decide which parent clones are added to the document.
            Dictionary<IGeometryComm, List<IGeometryComm>> geometryItems = new Dictionary<IGeometryComm, List<IGeometryComm>>();

            Dictionary<IGeometryComm, List<IGeometryComm>> geometryParents = new Dictionary<IGeometryComm, List<IGeometryComm>>();
            // Maps each original to its clone, for directly duplicated objects and for cloned
            // parent rows. Duct trees are not recorded here.
            Dictionary<IGeometryComm, IGeometryComm> clonedObjs = new Dictionary<IGeometryComm, IGeometryComm>();

            List<IGeometryComm> geometryPasted = new List<IGeometryComm>();

            // Reads the copy count from the control's data. If the data is missing or not an
            // IntegerComm the count stays 0 and the loop below does not run.
            List<ICommBase> guids = ((IViewSpec)m_NoOfCopies).GetData(CurrentContext);
            int noOfCopies = 0;
            if (guids.Count > 0 && guids[0] is IntegerComm)
                noOfCopies = ((IntegerComm)guids[0]).Value;
            double xOffset = getDataValueInMeter(m_XOffset);
            double yOffset = getDataValueInMeter(m_YOffset);
            double zOffset = getDataValueInMeter(m_ZOffset);

            // Each iteration produces one full copy. The per-copy collections are cleared, but
            // realSelectedObjects carries over and its values are overwritten as new clones are
            // made.
            for (int i = 1; i <= noOfCopies; i++)
            {
                geometryPasted.Clear();
                geometryItems.Clear();
                clonedObjs.Clear();
                geometryParents.Clear();


                // Root ducts already duplicated in this copy, so that a duct tree with several
                // selected members is duplicated only once per copy.
                List<IGeometryComm> duplicatedRootDuctList = new List<IGeometryComm>();


                foreach (IGeometryComm geo in selected)
                {
                    // Four cases are handled. An individually selectable non-duct is duplicated
                    // directly, and an individually selectable duct is duplicated once per copy. A
                    // non-selectable duct or diffuser causes its whole root duct tree to be
                    // duplicated. Any other non-selectable item causes its parent row to be
                    // duplicated.
                    if (geo.CanBeSelectedIndividually)
                    {
                        if (!(geo is NewDuct))
                        {
                            // The duplicate keeps the original's name and is added to the document
                            // immediately. Its clone is recorded in clonedObjs and, if it is a
                            // group member, in realSelectedObjects.
                            IGeometryComm output = (IGeometryComm)geo.Duplicate(geo.Name);
                            geometryPasted.Add(output);
                            geometryDocument.AddGeometryObject(output, true, false, true, CurrentContext);
                            clonedObjs[geo] = output;
                            if (realSelectedObjects.ContainsKey(geo))
                                realSelectedObjects[geo] = output;

                        }
                        else
                        {
                            if (!duplicatedRootDuctList.Contains(geo))
                            {
                                IGeometryComm output = (IGeometryComm)geo.Duplicate(geo.Name);
                                geometryPasted.Add(output);
                                geometryDocument.AddGeometryObject(output, true, false, true, CurrentContext);
                                duplicatedRootDuctList.Add(geo);

                                if (realSelectedObjects.ContainsKey(geo))
                                    realSelectedObjects[geo] = output;
                            }
                            else
                            {
                                // This duct was already duplicated in this copy, so no new
                                // duplicate is made. Instead geo's own children are searched for
                                // one whose name matches geo's, and geo is mapped to it.
                                foreach (IGeometryComm geoChild in geo.GetAllGeometryChildren(CurrentContext))
                                {
                                    string geoObjName = null;
                                    string cloneedObjName = null;
                                    if (geoChild is NewDuct)
                                        geoObjName = (geoChild as NewDuct).GetNameWithoutRootDuct(CurrentContext);
                                    else if (geoChild is Diffuser)
                                        geoObjName = (geoChild as Diffuser).GetNameWithoutRootDuct(CurrentContext);
                                    if (geo is NewDuct)
                                        cloneedObjName = (geo as NewDuct).GetNameWithoutRootDuct(CurrentContext);
                                    else if (geo is Diffuser)
                                        cloneedObjName = (geo as Diffuser).GetNameWithoutRootDuct(CurrentContext);


                                    // Names are compared without their root-duct part when both
                                    // sides are ducts or diffusers, and by full Name otherwise.
                                    // The loop does not break, so the last match wins.
                                    if (cloneedObjName != null && geoObjName != null)
                                    {
                                        if (cloneedObjName == geoObjName)
                                        {
                                            realSelectedObjects[geo] = geoChild;
                                        }
                                    }
                                    else if (geoChild.Name == geo.Name)
                                    {
                                        realSelectedObjects[geo] = geoChild;
                                    }
                                }

                            }
                        }
                    }
                    else
                    {

                        // Ducts and diffusers that cannot be selected alone are copied by
                        // duplicating their whole root duct tree.
                        if (geo is NewDuct || geo is Diffuser)
                        {
                            IGeometryComm rootduct = null;
                            if (geo is NewDuct)
                                rootduct = (geo as NewDuct).GetRootDuct((NewDuct)geo, CurrentContext);
                            else
                            {
                                // A diffuser's parent is cast to NewDuct to find the root duct,
                                // and the cast throws if the parent is anything else.
                                NewDuct _temp = (NewDuct)((geo as Diffuser).GetGeometryParent(CurrentContext));
                                rootduct = _temp.GetRootDuct(_temp, CurrentContext);

                            }

                            if (!duplicatedRootDuctList.Contains(rootduct))
                            {
                                IGeometryComm output = (IGeometryComm)rootduct.Duplicate(rootduct.Name);
                                geometryPasted.Add(output);
                                geometryDocument.AddGeometryObject(output, true, false, true, CurrentContext);

                                duplicatedRootDuctList.Add(rootduct);
                                if (realSelectedObjects.ContainsKey(rootduct))
                                    realSelectedObjects[rootduct] = output;
                            }
                            else
                            {
                                // Later members of a tree that was already duplicated are mapped
                                // to the matching child of the root duct's clone. This relies on
                                // realSelectedObjects holding that clone under the root duct's
                                // key.
                                if (realSelectedObjects.Count > 0)
                                {
                                    foreach (IGeometryComm geoChild in realSelectedObjects[rootduct].GetAllGeometryChildren(CurrentContext))
                                    {
                                        string geoObjName = null;
                                        string cloneedObjName = null;
                                        if (geoChild is NewDuct)
                                            geoObjName = (geoChild as NewDuct).GetNameWithoutRootDuct(CurrentContext);
                                        else if (geoChild is Diffuser)
                                            geoObjName = (geoChild as Diffuser).GetNameWithoutRootDuct(CurrentContext);
                                        if (geo is NewDuct)
                                            cloneedObjName = (geo as NewDuct).GetNameWithoutRootDuct(CurrentContext);
                                        else if (geo is Diffuser)
                                            cloneedObjName = (geo as Diffuser).GetNameWithoutRootDuct(CurrentContext);


                                        if (cloneedObjName != null && geoObjName != null)
                                        {
                                            if (cloneedObjName == geoObjName)
                                            {
                                                realSelectedObjects[geo] = geoChild;
                                            }
                                        }
                                        else if (geoChild.Name == geo.Name)
                                        {
                                            realSelectedObjects[geo] = geoChild;
                                        }
                                    }
                                }
                            }
                        }
                        else
                        {
                            // Other non-selectable items, such as racks and tiles, are copied by
                            // cloning their parent row. The first child seen in this copy creates
                            // the clone, and later children reuse clonedObjs[parent].
                            IGeometryComm parent = geo.GetGeometryParent(CurrentContext);
                            if (parent != null)
                            {
                                IGeometryComm parentClone = null;
                                if (!geometryItems.ContainsKey(parent))
                                {
                                    geometryItems[parent] = new List<IGeometryComm>();

                                    parentClone = (IGeometryComm)parent.Duplicate(parent.Name);
                                    geometryPasted.Add(parentClone);
                                    clonedObjs[parent] = parentClone;
                                }
                                geometryItems[parent].Add(geo);

                                // Inside the cloned row, the rack carrying geo's name becomes
                                // geo's clone when geo is a group member. The rack then replaces
                                // the row in geometryPasted so that placement moves the rack
                                // itself.
                                if (clonedObjs[parent] is RackRow)
                                {
                                    RackRow row = (RackRow)clonedObjs[parent];
                                    foreach (Rack rack in row.Racks)
                                    {
                                        if (rack.Name == geo.Name)
                                        {
                                            if (realSelectedObjects.ContainsKey(geo))
                                            {
                                                realSelectedObjects[geo] = rack;
                                                // Removing the row again after an earlier removal
                                                // leaves the list unchanged.
                                                geometryPasted.Remove(row);
                                                geometryPasted.Add(rack);
                                            }
                                        }
                                    }
                                }
                                else if (clonedObjs[parent] is TileRow)
                                {
                                    TileRow row = (TileRow)clonedObjs[parent];
                                    foreach (Tile tile in row.Tiles)
                                    {
                                        if (tile.Name == geo.Name)
                                        {
                                            if (realSelectedObjects.ContainsKey(geo))
                                            {
                                                realSelectedObjects[geo] = tile;
                                                geometryPasted.Remove(row);
                                                geometryPasted.Add(tile);
                                            }
                                        }
                                    }
                                }
                            }
                        }
                    }
                }
                // Parent row clones are added to the document only now, after all of their
                // selected children have been mapped.
                foreach (IGeometryComm parentGeo in geometryItems.Keys)
                {
                    geometryDocument.AddGeometryObject(clonedObjs[parentGeo], true, false, true, CurrentContext);
                }


                // Renames the inlet and outlet ports of each cloned SupplementalCooler after the
                // clone's name. One Make value has a single inlet and outlet, while other makes
                // index two of each. For example, a clone named "SC_2" of the single-port make
                // gets "inlet_SC_2" and "outlet_SC_2".
                foreach (IGeometryComm duplucatedGeo in clonedObjs.Values)
                {
                    if ((duplucatedGeo is SupplementalCooler))
                    {
                        SupplementalCooler sc = (SupplementalCooler)duplucatedGeo;
                        if (sc.Make.Value == "Liebert-XDV")
                        {
                            sc.Inlets.Children[0].Name = "inlet_" + sc.Name;
                            sc.Outlets.Children[0].Name = "outlet_" + sc.Name;
                        }
                        else
                        {
                            sc.Inlets.Children[0].Name = "inlet_1_" + sc.Name;
                            sc.Outlets.Children[0].Name = "outlet_" + sc.Name;
                            sc.Inlets.Children[1].Name = "inlet_2_" + sc.Name;
                            sc.Outlets.Children[1].Name = "outlet_1_" + sc.Name;
                        }
                    }
                }
                // Group member clones that are not already in the pasted list are added, so they
                // are moved together with the rest.
                if (realSelectedObjects.Count > 0)
                {
                    foreach (IGeometryComm @object in realSelectedObjects.Values) //so that racks are inserted as-is
                    {
                        if (!geometryPasted.Contains(@object))
                        {
                            geometryPasted.Add(@object);
                        }
                    };
                }


                IPreferencesComm preferences = (IPreferencesComm)CurrentContext.CurrentMainApplication["Preferences"];
                // The insert-position preference string must name a member of
                // ObjectInsertPlacementAdjustment, or Enum.Parse throws.
                ObjectInsertPlacementAdjustment _placement = (ObjectInsertPlacementAdjustment)Enum.Parse(typeof(ObjectInsertPlacementAdjustment), preferences.GetPreferenceAsString("General", "Object Insert Position", CurrentContext));


                // Target center for copy i is the original center plus i times each offset.
                double x = bounds.First.X + xOffset * i;
                double y = bounds.First.Y + yOffset * i;
                double z = bounds.First.Z + zOffset * i;

                // Passes the target point, the original center and size, and the objects pasted in
                // this copy to the placement routine.
                GeometryComm.DoPlacementAdjustmentManual(_placement, new CBTriplet<double, double, double>(x, y, z), new CBTriplet<double, double, double>(bounds.First.First, bounds.First.Second, bounds.First.Third), new CBTriplet<double, double, double>(bounds.Second.First, bounds.Second.Second, bounds.Second.Third), geometryPasted, false, CurrentContext);


                // Clones placed into a rebuilt group are collected here and skipped by the final
                // repair loop.
                List<IGeometryComm> groupedClones = new List<IGeometryComm>();
                if (selectedGroups.Count > 0)
                {
                    List<GeometryGroup> newGroups = new List<GeometryGroup>();
                    foreach (GeometryGroup group in selectedGroups)
                    {

                        // Each selected group is duplicated once per copy. Its items still carry
                        // the originals' GUIDs, so each item found by an original's GUID has its
                        // Name and DataPath repointed to the clone's GUID, and the clone is added
                        // to the graphics selection.
                        GeometryGroup newGroup = group.Duplicate();
                        newGroups.Add(newGroup);
                        List<IGeometryComm> listToDeleteFrom = new List<IGeometryComm>();
                        foreach (IGeometryComm key in realSelectedObjects.Keys)
                        {
                            GeometryGroup item = newGroup.GetItem(key.GUID);
                            if (item != null)
                            {
                                item.Name = realSelectedObjects[key].GUID;
                                item.DataPath.Value = realSelectedObjects[key].GUID;
                                groupedClones.Add(realSelectedObjects[key]);
                                listToDeleteFrom.Add(key);


                                rootDocument.AddSelection(realSelectedObjects[key], "Graphics", false, CurrentContext);

                            }
                        }
                        // Mappings used by this group are set to null in a second pass, after the
                        // enumeration of realSelectedObjects.Keys has finished.
                        foreach (IGeometryComm key in listToDeleteFrom)
                        {
                            realSelectedObjects[key] = null;

                        }
                        listToDeleteFrom.Clear();
                        // The group's geometry properties are updated from the repointed members,
                        // and the group is marked as cloned and repaired before it is added to the
                        // document.
                        newGroup.UpdateGeometryProperties(CurrentContext);
                        newGroup.isCloned = true;
                        newGroup.Repair(CurrentContext);
                        geometryDocument.AddGeometryObject(newGroup, true, false, CurrentContext);
                    }


                }
                // Every pasted clone outside a rebuilt group is repaired and refreshed, and
                // isCopied is set as soon as one such clone exists.
                foreach (IGeometryComm geo in geometryPasted)
                {
                    if (groupedClones.Contains(geo))
                        continue;
                    isCopied = true;
                    geo.Repair(CurrentContext);
                    geo.RefreshObject(CurrentContext);
                }
            }
        }


        /// <summary>
        /// Converts all three offsets to meters. If all three are zero the result is OVERLAP, and
        /// it is also OVERLAP when Y is zero and X and Z equal those of the last INSIDE_ROOM
        /// result. Otherwise it resolves the clipboard GUIDs the way pasteObjects does and tests
        /// only the last copy's X/Z footprint against the room bounds. Y is not checked against the
        /// room.
        /// </summary>
        PasteState getPasteState()
        {
            double xOffset = getDataValueInMeter(m_XOffset);
            double yOffset = getDataValueInMeter(m_YOffset);

            double zOffset = getDataValueInMeter(m_ZOffset);

            if (xOffset == 0 && zOffset == 0 && yOffset == 0)
                return PasteState.OVERLAP;

            // For example, if the first Apply with X 2, Z 0 and Y 0 fits the room, m_oldX becomes
            // 2 and m_oldZ becomes 0. A second Apply with the same values then reports OVERLAP.
            if (m_oldX == xOffset && m_oldZ == zOffset && yOffset == 0)
            {
                return PasteState.OVERLAP;
            }
            CoolSimDoc rootDoc = (CoolSimDoc)CurrentContext.CurrentRootDocument;
            // The room bounds are compared as a minimum corner in First and a maximum corner in
            // Second.
            CBTuple<DoubleTriple> roomBounds = rootDoc.GetRoom().GetAllBounds(CurrentContext);
            // 1. Get Selected Objects
            string guidList = System.Windows.Forms.Clipboard.GetText();
            List<IGeometryComm> selected = new List<IGeometryComm>();

            foreach (string guid in StringUtilities.SplitByComma(guidList))
            {
                foreach (ICommBase commBase in PathComm.FindObjects(guid, CurrentContext))
                {
                    if (commBase is GeometryGroup)
                    {
                        GeometryGroup group = commBase as GeometryGroup;
                        List<IGeometryGroup> groupItems = group.GetAllItems();
                        if (groupItems.Count > 0)
                        {
                            foreach (GeometryGroup itemGroup in groupItems)
                            {
                                ICommBase itemData = rootDoc.FindObject<ICommBase>(itemGroup.DataPath.Value, CurrentContext);
                                if (itemData is IGeometryComm)
                                    selected.Add((IGeometryComm)itemData);
                            }
                        }
                        else
                        {
                            // A group with no items falls back to the object at the group's own
                            // DataPath, which pasteObjects does not do.
                            ICommBase itemBase = rootDoc.FindObject<ICommBase>(group.DataPath.Value, CurrentContext);
                            if (itemBase is IGeometryComm)
                                selected.Add((IGeometryComm)itemBase);
                        }

                    }
                    else if (commBase is IGeometryComm)
                        selected.Add((IGeometryComm)commBase);
                }
            }


            // The offsets grow linearly with the copy index, so only the last copy, shifted by n
            // times each offset, is tested.
            List<ICommBase> guids = ((IViewSpec)m_NoOfCopies).GetData(CurrentContext);
            int noOfCopies = 0;
            if (guids.Count > 0 && guids[0] is IntegerComm)
                noOfCopies = ((IntegerComm)guids[0]).Value;
            // 2. Get center and size of the bounding box.
            CBTuple<DoubleTriple> bounds = NumericUtilities.GetCenterAndSizeFromBoundingBox(GeometryComm.GetBoundingBox(selected));
            DoubleTriple center = bounds.First;
            DoubleTriple size = bounds.Second;
            // For example, with center X 5, size X 2, an X offset of 1 and 3 copies, minX is 5+3−1
            // = 7 and maxX is 9. The copy is inside only if the room's X range covers 7 to 9.
            double minX = center.X + xOffset * noOfCopies - size.X / 2;
            double maxX = center.X + xOffset * noOfCopies + size.X / 2;
            double minZ = center.Z + zOffset * noOfCopies - size.Z / 2;
            double maxZ = center.Z + zOffset * noOfCopies + size.Z / 2;

            if (roomBounds.First.X <= minX && roomBounds.Second.X >= maxX && roomBounds.First.Z <= minZ && roomBounds.Second.Z >= maxZ)
            {
                // Only a result inside the room stores these offsets for the repeat check above.
                m_oldX = xOffset;
                m_oldZ = zOffset;
                return PasteState.INSIDE_ROOM;
            }

            return PasteState.OUTSIDE_ROOM;
        }

        /// <summary>
        /// Reads the control's first data item and converts it to meters. Missing or non-double
        /// data yields 0, which the paste-state check treats as no offset.
        /// </summary>
        double getDataValueInMeter(FloatViewSpec control)
        {

            List<ICommBase> dataItems = ((IViewSpec)control).GetData(CurrentContext);
            double value = 0;
            if (dataItems.Count > 0 && dataItems[0] is DoubleComm)
                value = ((DoubleComm)dataItems[0]).GetValueInUnits("m");
            return value;
        }
    }
}
