/*
 * Container of documents that accepts only turning vanes, on top of the base checks, and reports
 * TurningVane as its group type.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Comms
{
    public class TurningVaneContainer : ContainerOfDocuments
    {

        public TurningVaneContainer()
            : base()
        {
            ContainerNotStoredInDB = false;
            // During merges, unmatched items are removed and names are not used for matching.
            RemoveUnmatchedDuringMerge = true;
            IgnoreNamesDuringMerge = true;            
        }
        public override bool CanAddObject(ICommBase itemComm)
        {
            return itemComm is TurningVane && base.CanAddObject(itemComm);
        }

        public override Type GetGroupType()
        {
            return typeof(TurningVane);
        }
    }
}
