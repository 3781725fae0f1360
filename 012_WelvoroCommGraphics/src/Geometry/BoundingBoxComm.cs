/*
 * Holds a bounding box as two named TripletComm entries, Min Corner and Max Corner, which the
 * constructor adds. The properties read them back by those exact keys and cast them to
 * TripletComm.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Graphics.Base;

namespace Welvoro.Comm.Graphics.Geometry
{
   public class BoundingBoxComm : ContainerComm, IBoundingBoxComm
   {
      public virtual TripletComm MinCorner
      {
         get { return (TripletComm)this["Min Corner"]; }  
      }

      public virtual TripletComm MaxCorner
      {
         get { return (TripletComm)this["Max Corner"]; }  
      }

      public BoundingBoxComm()
      {
         this.Add("Min Corner", new TripletComm());
         this.Add("Max Corner", new TripletComm());
      }
   }
}
