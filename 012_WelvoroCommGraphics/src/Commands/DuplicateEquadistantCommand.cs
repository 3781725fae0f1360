/*
 * Duplicates each object in the Graphics selections once and shifts each geometry copy by the
 * Offset triplet. The Graphics selection is cleared first and then refilled with the shifted
 * copies, so afterwards only those copies are selected.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Graphics.Geometry;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Graphics.Commands
{
    public class DuplicateEquadistantCommand : ModelCommand
    {
        private int m_numToCreate = 11;
        /// <summary>
        /// Reads the triplet that the constructor stores in Args under the key Offset.
        /// </summary>
        public virtual TripletComm Offset { get { return (TripletComm)Args["Offset"]; } }

        [StateProperty(FieldTypes.Integer), CategoryAttribute("UngroupSelectedObjects"), DescriptionAttribute("")]
        public virtual int NumToCreate
        {
            get { return m_numToCreate; }
            set
            {
                m_numToCreate = value;
            }
        }

        public DuplicateEquadistantCommand()
        {
            CommandKey = "DuplicateEquadistant";
            Args.Add("Offset", new TripletComm());
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            IRootDocumentComm doc = args.Context.CurrentRootDocument;
            List<String> affectedGeometryParents = new List<String>();
            // The selections are captured before RemoveSelections, so the loop still has them to
            // iterate.
            Dictionary<String, List<IDocumentComm>> selections = doc.GetSelections("Graphics", args.Context);
            doc.RemoveSelections("Graphics", args.Context);
            foreach (String key in selections.Keys)
            {
                foreach (IDocumentComm idoc in selections[key])
                {
                    ICommBase comm = idoc;

                    // The copy keeps the source's Name.
                    IDocumentComm newIdoc = (IDocumentComm)comm.Duplicate(comm.Name);
                    if (newIdoc is IGeometryComm)
                    {
                        IGeometryComm fixedObj = (IGeometryComm)newIdoc;
                        // Each axis of the offset is added to the copy's translation; for example,
                        // a translation of (5,5,5) with an Offset of (1,0,2) becomes (6,5,7).
                        fixedObj.Transform.Translation.X.Value += Offset.X.Value;
                        fixedObj.Transform.Translation.Y.Value += Offset.Y.Value;
                        fixedObj.Transform.Translation.Z.Value += Offset.Z.Value;
                        // Copies that are not geometry are not selected again.
                        doc.AddSelection(fixedObj, "Graphics", false, args.Context);
                    }
                }
            }
        }
    }
}
