/*
 * Models a plug fan as a cylinder geometry document with the base name "Plug Fan", plus two nested
 * helper classes for its bounding box and bounding surfaces. The box and the surface list are kept
 * in ordinary fields rather than added as named children. The constructor creates both empty, so a
 * new fan never has null holders. PlugFanBoundingCube keeps corner points, min/max points, a
 * height and a plane code, and PlugFanBoundingSurface keeps two opposite corners, a rotation setup
 * and a flow rate.
 */
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Graphics.Geometry;

namespace Welvoro.CoolSim.Comms
{
    public class PlugFan : GeometryCylinderComm
    {
        private PlugFanBoundingCube m_box;
        private List<PlugFanBoundingSurface> m_surfaceList; 

        public PlugFanBoundingCube PlugFanBox
        {
            set
            {
                m_box = value; 
            }
            get
            {
                return m_box;
            }
        }

        public List<PlugFanBoundingSurface> SurfaceList
        {
            set
            {
                m_surfaceList = value;
            }
            get
            {
                return m_surfaceList;
            }
        }

        /// <summary>
        /// Both accessors forward to the base, so this type leaves library eligibility unchanged.
        /// </summary>
        public override bool CanAddToLibrary
        {
            get { return base.CanAddToLibrary; }
            set { base.CanAddToLibrary = value; }
        }

        public PlugFan()
        {
            ContainerNotStoredInDB = false;
            // A fresh box and an empty surface list give callers non-null holders to fill in.
            m_box = new PlugFanBoundingCube();
            m_surfaceList = new List<PlugFanBoundingSurface>();
        }

        protected override string getBaseName()
        {
            return "Plug Fan";
        }

        public class PlugFanBoundingCube
        {
            private List<DoubleTriple> m_cornerPoints;
            /// <summary>
            /// The constructor does not create this list, so MinMaxPoints stays null until it is
            /// assigned, unlike CornerPoints and Height.
            /// </summary>
            private List<DoubleTriple> m_minMaxPoints;
            private DoubleComm m_height;
            private int m_plane;

            public List<DoubleTriple> CornerPoints
            {
                get
                {
                    return m_cornerPoints;
                }
                set
                {
                    m_cornerPoints = value;
                }
            }

            public List<DoubleTriple> MinMaxPoints
            {
                get
                {
                    return m_minMaxPoints;
                }
                set
                {
                    m_minMaxPoints = value;
                }
            }

            public DoubleComm Height
            {
                get
                {
                    return m_height;
                }
                set
                {
                    m_height = value;
                }
            }

            public int Plane
            {
                get
                {
                    return m_plane;
                }
                set
                {
                    m_plane = value;
                }
            }

            public PlugFanBoundingCube()
            {
                m_cornerPoints = new List<DoubleTriple>();
                m_height = new DoubleComm();
                // The plane is stored as the int value of DiffuserPlane and defaults to XZ.
                m_plane = (int)DiffuserPlane.XZ;
            }
        }

        public class PlugFanBoundingSurface
        {
            private CBTuple<DoubleTriple> m_cornerPoints;   //Two opposite corners defining a surface area.
            private int m_rotationAxis;

            /// <summary>
            /// The sign and the axis are plain ints; the constructor starts them at -1 and at the
            /// int value of Axis.Y, with an angle of 0.
            /// </summary>
            private int m_rotateSign;
            private double m_rotationAngle;
            private DoubleComm m_volFlow;

            public CBTuple<DoubleTriple> OppositeCornerPoints
            {
                get
                {
                    return m_cornerPoints;
                }
                set
                {
                    m_cornerPoints = value;
                }
            }

            public int RotationAxis
            {
                get
                {
                    return m_rotationAxis;
                }
                set
                {
                    m_rotationAxis = value;
                }
            }

            public int RotateSign
            {
                get
                {
                    return m_rotateSign;
                }
                set
                {
                    m_rotateSign = value;
                }
            }
            public double RotationAngle
            {
                get
                {
                    return m_rotationAngle;
                }
                set
                {
                    m_rotationAngle = value;
                }
            }

            public DoubleComm FlowRate
            {
                get
                {
                    return m_volFlow;
                }
                set
                {
                    m_volFlow = value;
                }
            }

            /// <summary>
            /// Every member is set here, so a new surface has an empty corner tuple and a new
            /// DoubleComm for its flow rate rather than nulls.
            /// </summary>
            public PlugFanBoundingSurface()
            {
                m_cornerPoints = new CBTuple<DoubleTriple>();
                m_rotationAxis = (int)Welvoro.Graphics.Base.Axis.Y;
                m_rotateSign = -1;
                m_rotationAngle = 0.0;
                m_volFlow = new DoubleComm();
            }
        }
    }
}
