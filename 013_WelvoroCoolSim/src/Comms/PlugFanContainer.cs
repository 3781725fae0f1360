/*
 * Holds plug fans as a document container that accepts an object only when it is a PlugFan and the
 * base container also allows it, and reports PlugFan as its group type.
 */
using System;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;


namespace Welvoro.CoolSim.Comms
{
    public class PlugFanContainer : ContainerOfDocuments
    {
        public PlugFanContainer()
        {
            ContainerNotStoredInDB = false;
            RemoveUnmatchedDuringMerge = true;
            IgnoreNamesDuringMerge = true;
        }

        public override bool CanAddObject(ICommBase itemComm)
        {
            return (itemComm is PlugFan) && base.CanAddObject(itemComm);
        }

        public override Type GetGroupType()
        {
            return typeof(PlugFan);
        }
    }
}
