/*
 * A container of three named documents describing a post-processing slice: a string Axis, a double
 * SliceValue carrying the quantity "Length", and a bool Visible. The constructor registers each
 * under its key, and every property getter casts the indexer lookup for that key back to its type.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.DataComms {
    public class AdvPostData : ContainerOfDocuments
    {

        public StringComm Axis
        {
            get { return (StringComm)this["Axis"]; }
        }

        public DoubleComm SliceValue
        {
            get { return (DoubleComm)this["SliceValue"]; }
        }

        public BoolComm Visible
        {
            get { return (BoolComm)this["Visible"]; }
        }

        public AdvPostData():base()
        {
            StringComm obj = new StringComm();
            this.Add("Axis", obj);

            DoubleComm dv = new DoubleComm();
            dv.Quantity = "Length";
            this.Add("SliceValue", dv);

            BoolComm bv = new BoolComm();
            this.Add("Visible", bv);
        }       
    }
}
