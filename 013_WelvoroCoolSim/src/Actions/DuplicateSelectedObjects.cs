/*
 * Duplicates the graphics selection of the current root document. Each selected item, or its
 * geometry parent when the item cannot be selected on its own, is cloned once and added back to
 * the document. The constructor adds four named child settings with default values. CanAddObject
 * extends the base rule so that children with those four names are accepted.
 */
using System.Collections.Generic;
using System.ComponentModel;

using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim.Actions;
using Welvoro.CoolSim.Comms;
using Microsoft.VisualBasic;

namespace Welvoro.CoolSim.Actions
{
    // ----------------------------------------------------------------------------------------
    //   DuplicateCoolSimObjects
    // ----------------------------------------------------------------------------------------
    // Duplicates the objects in the graphics selection.
    // --------------------------------------------------
    //   DuplicateCoolSimObjects
    // --------------------------------------------------
    public class DuplicateSelectedObjects : ActionGuiCommand
    {

        // ------------------------------------------------
        //   SelectionGroup
        // ------------------------------------------------
        #region SelectionGroup
        private string m_selectionGroup;
        [StateProperty(FieldTypes.Text)]
        [Category("DuplicateCoolSimObjects")]
        [Description("")]
        public virtual string SelectionGroup
        {
            get
            {
                return m_selectionGroup;
            }
            set
            {
                m_selectionGroup = value;
            }
        }
        #endregion

        // Constructor
        public DuplicateSelectedObjects() : base()
        {
            // The key "DuplicateCoolSimObjects" differs from the class name. IsMatch compares
            // against that same string, not the type name.
            m_commandKey = "DuplicateCoolSimObjects";
            // Lists six data-argument property names in one comma-separated string; four of them
            // name the children added just below.
            m_dataArgPropertyNames = "TargetPaths,SelectionGroup,Direction,Spacing,NumberOfCopies,RoundToNearest";

            // Adds the four named settings with defaults: a NormalVectorComm for Direction,
            // Spacing 0.2 and RoundToNearest 0.05 (both passed the "Length" label), and
            // NumberOfCopies 2.
            this.Add("Direction", new NormalVectorComm());
            this.Add("Spacing", new DoubleComm(.2 , "Length"));
            this.Add("RoundToNearest", new DoubleComm(.05, "Length"));
            this.Add("NumberOfCopies", new IntegerComm(2));
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            // Returns true for anything the base accepts, plus any child whose Name exactly
            // matches one of the four setting names. The comparison is case-sensitive.
            return base.CanAddObject(itemComm) || 
                itemComm.Name == "Direction" ||
                itemComm.Name == "Spacing" ||
                itemComm.Name == "RoundToNearest" ||
                itemComm.Name == "NumberOfCopies";
        }
        public override bool IsMatch(CommandEventArgs args)
        {
            // Match the command name
            if (args.CommandName == "DuplicateCoolSimObjects")
                return true;
            // No Match
            return false;
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            var document = args.Context.CurrentApplication.Session.CurrentContext.CurrentRootDocument;
            var selected = new List<string>();
            var selections = document.GetSelections("Graphics", args.Context);
            foreach (var key in selections.Keys)
            {
                foreach (IDocumentComm item in selections[key])
                {
                    // Each selected item is duplicated under its own name and added to the room;
                    // Direction, Spacing and NumberOfCopies are not read here. A part that can't
                    // be selected on its own (a rack, a tile) is duplicated with its row, once.
                    var targetItem = (IGeometryComm)item;
                    if (!targetItem.CanBeSelectedIndividually)
                        targetItem = targetItem.GetGeometryParent(args.Context);
                    // Example: selecting two parts of the same row maps both of them to that row.
                    // The first adds the row's GUID to selected and is cloned. The second finds
                    // the GUID already in the list and is skipped.
                    if (selected.Contains(targetItem.GUID))
                        continue;
                    selected.Add(targetItem.GUID);
                    // The clone keeps targetItem's Name. The casts to IGeometryComm and
                    // IGeometryDocument throw InvalidCastException if the item or the document is
                    // of another type.
                    IDocumentComm clone = (IDocumentComm)targetItem.Duplicate(targetItem.Name);
                    ((IGeometryDocument)document).AddGeometryObject((IGeometryComm)clone, true, true, args.Context);
                }
            }
        }
    }
}
