/*
 * Rotates each geometry object found at DataPath about a vector by an angle, then raises the
 * command's event. The angle and vector are child atoms of the command, added in the constructor:
 * a DoubleComm named Rotation Angle with Angle quantity, and a TripletComm under Rotation Vector
 * with Length quantity. run reads both at call time. Objects on the path that are not
 * IGeometryComm are skipped.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.AtomLists;

namespace Welvoro.Comm.Graphics.Commands
{
    public class RotateObjectsCommand : ModelCommand
    {
        private DoubleComm m_rotateBy;

        public DoubleComm RotationAngle
        {
            get { return m_rotateBy; }
        }

        public TripletComm RotationVector
        {
            get { return (TripletComm)this["Rotation Vector"]; }
        }

        public RotateObjectsCommand():base()
        {
            CommandKey = "RotateGraphicsObjects";
            m_rotateBy = new DoubleComm();
            m_rotateBy.Name = "Rotation Angle";
            m_rotateBy.Quantity = "Angle";
            Add(m_rotateBy);

            Add("Rotation Vector", new TripletComm() { Quantity = "Length" });
        }

        protected override void run(ICommBase sender, CommandEventArgs args)
        {
            List<ICommBase> translatedObjects = null;
            // A null or empty DataPath leaves the list null, so nothing is rotated, but the event
            // is still raised.
            if (!String.IsNullOrEmpty(DataPath))
            {
                translatedObjects = PathComm.FindObjects(DataPath, args.Context);
            }
            CBTriple<double> rotVector = new CBTriple<double>(RotationVector.X.Value, RotationVector.Y.Value, RotationVector.Z.Value);
            if (translatedObjects != null)
            {
                foreach (ICommBase obj in translatedObjects)
                {
                    if (obj is IGeometryComm)
                    {
                        ((IGeometryComm)obj).RotateObject(rotVector, RotationAngle.Value, args.Context);
                    }
                }
            }
            RaiseEvent(sender, args.Context);
        }
    }
}
