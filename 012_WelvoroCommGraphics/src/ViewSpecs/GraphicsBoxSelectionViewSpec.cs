/*
 * Builds a modal "Selection Options" dialog that lists the geometry selected in the graphics view,
 * with one bordered group per geometry type and a checkbox for each item. getSelectedObjects
 * collects the selection and replaces items that belong to a geometry group with the group itself.
 * buildSpec turns that map into layouts and checkboxes. Each checkbox is backed by a BoolComm that
 * is added to the current package and recorded in m_Comms, and CloseOut removes those comms from
 * the package again.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.Singletons;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Graphics.Interfaces;

namespace Welvoro.Comm.Graphics.ViewSpecs
{
    class GraphicsBoxSelectionViewSpec : StandardFormViewSpec
    {

        /// <summary>
        /// Package that receives the BoolComms; it is reassigned for every checkbox, and CloseOut
        /// removes the comms from it.
        /// </summary>
        IPackageComm m_package;
        /// <summary>
        /// BoolComms created by the current build; buildSpec recreates the list and CloseOut
        /// empties it.
        /// </summary>
        List<ICommBase> m_Comms;
        public GraphicsBoxSelectionViewSpec()
        {
            // Sets up a modal, close-only dialog with manual sizing; buildSpec later sets the size
            // to 320 by 315.
            FormButtonType = StandardFormButtonType.CloseOnly;
            IsModal = true;
            IsTopMost = false;
            Name = "Selection Options";
            Label = "Selection Options";
            FormSizeType = StandardFormSizeType.Manual;
            FormType = StandardFormType.NoIcon;
        }

        /// <summary>
        /// Maps type names to the distinct selected geometry objects of each type. A selected
        /// document that belongs to a group is represented once by that group, keyed by the group's
        /// Type. Other documents are looked up by GUID and kept only if they implement
        /// IGeometryComm. For example, two selected lines in one group give a single entry under
        /// the group's type, while an ungrouped line appears under its own type.
        /// </summary>
        private Dictionary<string, HashSet<IGeometryComm>> getSelectedObjects()
        {
            IGeometryDocument rootDoc = (IGeometryDocument)CurrentContext.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            IRootDocumentComm rootDocument = CurrentContext.CurrentRootDocument;
            var Selections = rootDocument.GetSelections("Graphics", CurrentContext);
            // Assumes the root document has at least one GeometryGroupContainer child; only the
            // first one is used.
            var groups = (IContainerComm)rootDocument.GetCommChildrenByType("GeometryGroupContainer", false)[0];
            Dictionary<string, HashSet<IGeometryComm>> groupMap = new Dictionary<string, HashSet<IGeometryComm>>();
            foreach (var key in Selections.Keys)
            {
                foreach (IDocumentComm doc in Selections[key])
                {
                    // With no groups, the group lookup is skipped and every selected document is
                    // resolved directly by GUID.
                    if (groups.Count > 0)
                    {
                        // Check if its in a group, use the group if so
                        IGeometryGroup group = null;
                        // The first group that contains the document's GUID wins, so a document in
                        // several groups is mapped to the earliest one.
                        foreach (var g in groups)
                        {
                            if (((IGeometryGroup)g).ContainsItem(doc.GUID))
                            {
                                group = (IGeometryGroup)g;
                                break;
                            }
                        }

                        if (group != null)
                        {
                            IGeometryComm gcomm = (IGeometryComm)group;
                            // The HashSet keeps a group only once, even when several of its
                            // members are selected.
                            if (groupMap.ContainsKey(gcomm.Type))
                                groupMap[gcomm.Type].Add(gcomm);
                            else
                            {
                                HashSet<IGeometryComm> hash = new HashSet<IGeometryComm>();
                                hash.Add(gcomm);
                                groupMap.Add(gcomm.Type, hash);
                            }
                        }
                        else
                        {
                            ICommBase comm = rootDoc.FindObject<ICommBase>(doc.GUID, CurrentContext);

                            if (comm is IGeometryComm)
                            {
                                if (groupMap.ContainsKey(comm.Type))
                                    groupMap[comm.Type].Add((IGeometryComm)comm);
                                else
                                {
                                    HashSet<IGeometryComm> hash = new HashSet<IGeometryComm>();
                                    hash.Add((IGeometryComm)comm);
                                    groupMap.Add(((IGeometryComm)comm).Type, hash);
                                }
                            }
                        }
                    }
                    else
                    {
                        ICommBase comm = rootDoc.FindObject<ICommBase>(doc.GUID, CurrentContext);
                        if (comm is IGeometryComm)
                        {
                            if (groupMap.ContainsKey(comm.Type))
                                groupMap[comm.Type].Add((IGeometryComm)comm);
                            else
                            {
                                HashSet<IGeometryComm> hash = new HashSet<IGeometryComm>();
                                hash.Add((IGeometryComm)comm);
                                groupMap.Add(((IGeometryComm)comm).Type, hash);
                            }
                        }
                    }
                }
            }
            return groupMap;
        }
        protected override void buildSpec(ICommContext context)
        {
            // With nothing selected, the method returns before clearing, so any earlier content
            // stays and no long-operation events fire.
            Dictionary<string, HashSet<IGeometryComm>> geometryMap = getSelectedObjects();
            if (geometryMap.Count == 0)
                return;

            fireStartLongOperationEvent(context);
            // Removes views from any previous build before the layout is recreated.
            this.Clear<IViewSpec>();
            Width = 320;
            Height = 315;
            AutoScroll = true;
            ScrollType = ScrollTypes.Both;
            VerticalLayoutViewSpec baseView = new VerticalLayoutViewSpec()
            {
                Name = "verticalBaseLayout",
                AutoScroll = true,
                ScrollType = ScrollTypes.Both,
                Height = -1,
                Width = -1,

            };
            Add(baseView);

            // getCheckBox appends to this list, so it must exist before the first checkbox is
            // created.
            m_Comms = new List<ICommBase>();
            foreach (var key in geometryMap.Keys)
            {
                LineGroupViewSpec group = new LineGroupViewSpec()
                {
                    Name = key,
                    Label = key,
                    ShowBorder = true,
                    Height = -1,
                    Width = -1,
                    BottomMargin = 0,
                    TopMargin = 0,
                    TopPadding = 0,
                    BottomPadding = 0
                };
                baseView.Add(group);   // add the group to the view

                VerticalLayoutViewSpec groupMemberView = new VerticalLayoutViewSpec()
                {
                    Name = group + "_vLayout",
                    Height = -1,
                    Width = -1,
                    BottomMargin = 0,
                    TopMargin = 0,
                    TopPadding = 0,
                    BottomPadding = 0
                };

                group.Add(groupMemberView);  // add the line layout to the view

                // The counter restarts at 1 for each type entry, which numbers the items within
                // that group: the second group entry is labelled Group_2.
                int i = 1;
                foreach (IGeometryComm gcomm in geometryMap[key])
                {
                    if (key == "GeometryGroup")
                    {
                        // FullType plus the entry number becomes the BoolComm name and the data
                        // path leaf, so each item has its own path.
                        int n = i++;
                        BooleanViewSpec check = getCheckBox(gcomm.FullType + "_" + n, "Group_"+ n, group, context);
                        groupMemberView.Add(check);  // add the geometry comm
                    }
                    else
                    {
                        // Non-group items use the same FullType_number naming, but their label is
                        // the geometry's own Name.
                        BooleanViewSpec check = getCheckBox(gcomm.FullType + "_" + i++, gcomm.Name, group, context );
                        groupMemberView.Add(check);  // add the geometry comm
                    }
                }
            }

            // A borderless group placed last in the vertical layout that holds the Close button.
            LineGroupViewSpec lineGroup = new LineGroupViewSpec()
            {
                Name = "ButtonsGroup",
                ShowBorder = false,
                Label = "",
                Height = -1,
                Width = -1               
            };
            baseView.Add(lineGroup);

            HorizontalLayoutViewSpec horizLayout = new HorizontalLayoutViewSpec()
            {
                Height = -1,
                Width = -1
            };

            ButtonViewSpec closeButton = new ButtonViewSpec()
            {
                Name = "CloseButton",
                BuddyId = GUID,
                Label = "Close"                               
            };

            horizLayout.Add(closeButton);
            lineGroup.Add(horizLayout);
            // Lays out the rebuilt tree recursively before the long operation is reported as
            // finished.
            PerformLayout(context, true);
            fireEndLongOperationEvent(context);
            
        }

        public override void HandleCommandEvent(ICommBase sender, Welvoro.Comm.Commands.CommandEventArgs args)
        {
            // Only the Close button's Pressed event is acted on; other events are dropped here,
            // and the base handler is not invoked.
            if ( args.CommandName == "Pressed"  && sender is ButtonViewSpec && sender.Name == "CloseButton")
            {
                CloseOut(args.Context);
            }
        }

        public override void CloseOut(ICommContext context)
        {
            // m_Comms stays null until a buildSpec gets past the empty-selection check, so closing
            // before then only runs the base CloseOut.
            if (m_Comms != null)
            {
                // Removes each BoolComm that getCheckBox added, then clears the list so that a
                // second CloseOut removes nothing.
                foreach (ICommBase comm in m_Comms)
                    m_package.Remove(comm);
                m_Comms.Clear();
            }

            base.CloseOut(context);
        }

        /// <summary>
        /// Creates a BoolComm named controlName with an initial value of true and registers it in
        /// the current package and in m_Comms. It then asks GuiSpecManager for a view of that comm.
        /// The data path is this form's DataPath, then the package name, then controlName; for
        /// package pkg and name X_2 that is DataPath/pkg/X_2, so the checkbox binds to that
        /// BoolComm. The cast assumes the returned view is a BooleanViewSpec.
        /// </summary>
        private BooleanViewSpec getCheckBox(string controlName, string controlLabel, IViewSpec parent, ICommContext context )
        {
            BoolComm comm = new BoolComm() { Name = controlName, Value = true };
            m_package = context.CurrentApplication.Session.CurrentContext.CurrentPackage;
            m_package.Add(comm);
            m_Comms.Add(comm);
            IViewSpec checkBox = GuiSpecManager.Instance.GetView(comm, parent);
            checkBox.CurrentContext = context;
            checkBox.DataPath = DataPath + "/" + m_package.Name + "/" + controlName;
            checkBox.Label = controlLabel;
            checkBox.Alignment = AlignmentTypes.AnchorLeftTopRight;
            // A fixed height of 7 and zero margins and padding pack the checkboxes tightly in the
            // group's vertical layout.
            checkBox.Height = 7; checkBox.MaximumHeight = 7;
            checkBox.BottomMargin = 0; checkBox.TopMargin = 0;
            checkBox.TopPadding = 0; checkBox.BottomPadding = 0;

            return (BooleanViewSpec)checkBox;
        }
    }

}
