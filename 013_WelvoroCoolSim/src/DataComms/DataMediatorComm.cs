/*
 * Helpers that read room geometry for 2D use. One turns the current document's room size into an
 * integer rectangle; the other finds the axis-aligned bounding box of a list of 2D points.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using System;
using System.Collections.Generic;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Graphics.Geometry;
using System.Drawing;

namespace Welvoro.CoolSim.DataComms
{
    public class DataMediatorComm : CommBase
    {
        #region vars
        private List<TripletComm> m_cornerPts = new List<TripletComm>();
        private List<double> m_measurements = new List<double>();
        #endregion

        #region intarface

        #region re

        public Rectangle getRoomObject()
        {
            // The cast requires the current document to be a CoolSimDoc.
            GeometryComm room = ((CoolSimDoc)ApplicationManager.Instance.CurrentApplication.Session.CurrentContext.CurrentDocument).GetRoom();
            double height = room.Size.Z.Value, width = room.Size.X.Value;
            // Width comes from the room's X size and Height from its Z size. Convert.ToInt32
            // rounds to the nearest integer with ties to even, so 12.5 becomes 12 and 13.5 becomes
            // 14.
            return new Rectangle() { Width = Convert.ToInt32(width), Height = Convert.ToInt32(height) };
        }

        public CBTuple<DoubleTuple> computeRoomBB(List<DoubleTuple> pts)
        {
            CBTuple<DoubleTuple> bb = new CBTuple<DoubleTuple>();
            DoubleTuple min = new DoubleTuple();
            DoubleTuple max = new DoubleTuple();
            // Min starts at the largest double and max at the most negative one, so the first
            // point sets both corners. An empty list returns these extremes unchanged. Example:
            // points (2,5) and (4,1) give min (2,1) and max (4,5).
            min.First = double.MaxValue;
            min.Second = double.MaxValue;
            max.First = double.MinValue;
            max.Second = double.MinValue;
            foreach (DoubleTuple pt in pts)
            {
                if (min.First > pt.X)
                {
                    min.First = pt.X;
                }
                if (min.Second > pt.Y)
                {
                    min.Second = pt.Y;
                }
                if (max.First < pt.X)
                {
                    max.First = pt.X;
                }
                if (max.Second < pt.Y)
                {
                    max.Second = pt.Y;
                }
            }
            // First holds the minimum corner and Second the maximum corner, each with X in First
            // and Y in Second.
            bb.First = min;
            bb.Second = max;
            return bb;
        }

        #endregion
        #endregion
    }
}
