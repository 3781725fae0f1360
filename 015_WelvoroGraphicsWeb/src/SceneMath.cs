using System;

namespace Welvoro.Graphics.Web
{
    /// <summary>
    /// A point or direction in scene space. A struct, so a copy can be edited by component
    /// (<c>p[axis] = ...</c>) and stored back.
    /// </summary>
    internal struct V3
    {
        public double X;
        public double Y;
        public double Z;

        public V3(double x, double y, double z)
        {
            X = x;
            Y = y;
            Z = z;
        }

        public static readonly V3 Zero = new V3(0, 0, 0);
        public static readonly V3 One = new V3(1, 1, 1);
        public static readonly V3 UnitX = new V3(1, 0, 0);
        public static readonly V3 UnitY = new V3(0, 1, 0);
        public static readonly V3 UnitZ = new V3(0, 0, 1);

        /// <summary>Component by index: 0 is X, 1 is Y, 2 is Z.</summary>
        public double this[int i]
        {
            get { return i == 0 ? X : (i == 1 ? Y : Z); }
            set
            {
                if (i == 0) X = value;
                else if (i == 1) Y = value;
                else Z = value;
            }
        }

        public double Length => Math.Sqrt(X * X + Y * Y + Z * Z);

        /// <summary>Unit length in the same direction; a zero vector stays zero.</summary>
        public V3 Normalized()
        {
            double l = Length;
            return l > 0 ? this * (1.0 / l) : this;
        }

        public static V3 operator +(V3 a, V3 b) => new V3(a.X + b.X, a.Y + b.Y, a.Z + b.Z);
        public static V3 operator -(V3 a, V3 b) => new V3(a.X - b.X, a.Y - b.Y, a.Z - b.Z);
        public static V3 operator -(V3 a) => new V3(-a.X, -a.Y, -a.Z);
        public static V3 operator *(V3 a, double s) => new V3(a.X * s, a.Y * s, a.Z * s);
        public static V3 operator *(double s, V3 a) => a * s;

        public static double Dot(V3 a, V3 b) => a.X * b.X + a.Y * b.Y + a.Z * b.Z;
        public static V3 Cross(V3 a, V3 b) => new V3(a.Y * b.Z - a.Z * b.Y, a.Z * b.X - a.X * b.Z, a.X * b.Y - a.Y * b.X);

        /// <summary>Component by component product.</summary>
        public static V3 Mul(V3 a, V3 b) => new V3(a.X * b.X, a.Y * b.Y, a.Z * b.Z);
        public static V3 Min(V3 a, V3 b) => new V3(Math.Min(a.X, b.X), Math.Min(a.Y, b.Y), Math.Min(a.Z, b.Z));
        public static V3 Max(V3 a, V3 b) => new V3(Math.Max(a.X, b.X), Math.Max(a.Y, b.Y), Math.Max(a.Z, b.Z));

        public override string ToString() => X + ", " + Y + ", " + Z;
    }

    /// <summary>
    /// A rotation as a unit quaternion (X, Y, Z vector part, W scalar part).
    /// </summary>
    internal struct Quat
    {
        public double X;
        public double Y;
        public double Z;
        public double W;

        public Quat(double x, double y, double z, double w)
        {
            X = x;
            Y = y;
            Z = z;
            W = w;
        }

        public static readonly Quat Identity = new Quat(0, 0, 0, 1);

        /// <summary>Rotation by an angle in radians about an axis; a zero axis or angle gives identity.</summary>
        public static Quat AxisAngle(double angle, V3 axis)
        {
            double l = axis.Length;
            if (l < 1e-12 || angle == 0)
                return Identity;
            double s = Math.Sin(0.5 * angle) / l;
            return new Quat(axis.X * s, axis.Y * s, axis.Z * s, Math.Cos(0.5 * angle));
        }

        /// <summary>The product a·b: the rotation b, followed by a.</summary>
        public static Quat Mul(Quat a, Quat b)
        {
            return new Quat(
                a.W * b.X + a.X * b.W + a.Y * b.Z - a.Z * b.Y,
                a.W * b.Y - a.X * b.Z + a.Y * b.W + a.Z * b.X,
                a.W * b.Z + a.X * b.Y - a.Y * b.X + a.Z * b.W,
                a.W * b.W - a.X * b.X - a.Y * b.Y - a.Z * b.Z);
        }

        /// <summary>Product in scene-graph order: the rotation first, then second.</summary>
        public static Quat OsgMul(Quat first, Quat second) => Mul(second, first);

        /// <summary>The shortest rotation taking the direction from onto the direction to.</summary>
        public static Quat FromTo(V3 from, V3 to)
        {
            V3 a = from.Normalized(), b = to.Normalized();
            double d = V3.Dot(a, b);
            if (d >= 1 - 1e-12)
                return Identity;
            if (d <= -1 + 1e-12)
            {
                // Opposite directions: half a turn about any axis at right angles to them.
                V3 axis = V3.Cross(V3.UnitX, a);
                if (axis.Length < 1e-6)
                    axis = V3.Cross(V3.UnitY, a);
                return AxisAngle(Math.PI, axis);
            }
            V3 c = V3.Cross(a, b);
            return new Quat(c.X, c.Y, c.Z, 1 + d).Normalized();
        }

        /// <summary>Rotations about X, then Y, then Z, the angles in degrees.</summary>
        public static Quat FromEulerDegrees(V3 deg)
        {
            const double r = Math.PI / 180;
            Quat qx = AxisAngle(deg.X * r, V3.UnitX), qy = AxisAngle(deg.Y * r, V3.UnitY), qz = AxisAngle(deg.Z * r, V3.UnitZ);
            return OsgMul(OsgMul(qx, qy), qz);
        }

        public Quat Normalized()
        {
            double l = Math.Sqrt(X * X + Y * Y + Z * Z + W * W);
            return l > 0 ? new Quat(X / l, Y / l, Z / l, W / l) : Identity;
        }

        /// <summary>Angle in radians and unit axis; no rotation gives angle 0 about +Z.</summary>
        public void ToAxisAngle(out double angle, out V3 axis)
        {
            Quat q = Normalized();
            double s = Math.Sqrt(Math.Max(0, 1 - q.W * q.W));
            if (s < 1e-12)
            {
                angle = 0;
                axis = V3.UnitZ;
                return;
            }
            angle = 2 * Math.Acos(Math.Max(-1, Math.Min(1, q.W)));
            axis = new V3(q.X / s, q.Y / s, q.Z / s);
        }
    }

    /// <summary>
    /// 4x4 matrices as double[16] in column-major order (element row r, column c at c * 4 + r),
    /// the layout the page's camera matrices arrive in. Points are columns: M * p.
    /// </summary>
    internal static class Mat
    {
        public static double[] Identity()
        {
            return new double[] { 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1, 0, 0, 0, 0, 1 };
        }

        /// <summary>a * b: b applied first, then a.</summary>
        public static double[] Mul(double[] a, double[] b)
        {
            var m = new double[16];
            for (int c = 0; c < 4; c++)
                for (int r = 0; r < 4; r++)
                    m[c * 4 + r] = a[r] * b[c * 4] + a[4 + r] * b[c * 4 + 1] + a[8 + r] * b[c * 4 + 2] + a[12 + r] * b[c * 4 + 3];
            return m;
        }

        /// <summary>The inverse by Gauss-Jordan elimination; a singular matrix gives all NaN.</summary>
        public static double[] Invert(double[] m)
        {
            var a = new double[4, 8];
            for (int r = 0; r < 4; r++)
            {
                for (int c = 0; c < 4; c++)
                    a[r, c] = m[c * 4 + r];
                a[r, 4 + r] = 1;
            }
            for (int col = 0; col < 4; col++)
            {
                int piv = col;
                for (int r = col + 1; r < 4; r++)
                    if (Math.Abs(a[r, col]) > Math.Abs(a[piv, col]))
                        piv = r;
                if (Math.Abs(a[piv, col]) < 1e-300)
                {
                    var nan = new double[16];
                    for (int i = 0; i < 16; i++)
                        nan[i] = double.NaN;
                    return nan;
                }
                if (piv != col)
                    for (int c = 0; c < 8; c++)
                    {
                        double t = a[col, c]; a[col, c] = a[piv, c]; a[piv, c] = t;
                    }
                double inv = 1.0 / a[col, col];
                for (int c = 0; c < 8; c++)
                    a[col, c] *= inv;
                for (int r = 0; r < 4; r++)
                {
                    if (r == col || a[r, col] == 0)
                        continue;
                    double f = a[r, col];
                    for (int c = 0; c < 8; c++)
                        a[r, c] -= f * a[col, c];
                }
            }
            var res = new double[16];
            for (int r = 0; r < 4; r++)
                for (int c = 0; c < 4; c++)
                    res[c * 4 + r] = a[r, 4 + c];
            return res;
        }

        /// <summary>The point through a projective matrix, divided by w.</summary>
        public static V3 Project(double[] m, V3 p)
        {
            double w = m[3] * p.X + m[7] * p.Y + m[11] * p.Z + m[15];
            return Point(m, p) * (1.0 / w);
        }

        /// <summary>The point through an affine matrix (w taken as 1).</summary>
        public static V3 Point(double[] m, V3 p)
        {
            return new V3(
                m[0] * p.X + m[4] * p.Y + m[8] * p.Z + m[12],
                m[1] * p.X + m[5] * p.Y + m[9] * p.Z + m[13],
                m[2] * p.X + m[6] * p.Y + m[10] * p.Z + m[14]);
        }

        /// <summary>A direction: the matrix without its translation.</summary>
        public static V3 Dir(double[] m, V3 d)
        {
            return new V3(
                m[0] * d.X + m[4] * d.Y + m[8] * d.Z,
                m[1] * d.X + m[5] * d.Y + m[9] * d.Z,
                m[2] * d.X + m[6] * d.Y + m[10] * d.Z);
        }

        public static double[] Scale(V3 s)
        {
            return new double[] { s.X, 0, 0, 0, 0, s.Y, 0, 0, 0, 0, s.Z, 0, 0, 0, 0, 1 };
        }

        public static double[] FromQuat(Quat q)
        {
            return Compose(V3.Zero, q, V3.One);
        }

        /// <summary>Translation * rotation * scale: scaled first, then rotated, then moved.</summary>
        public static double[] Compose(V3 t, Quat q, V3 s)
        {
            q = q.Normalized();
            double x = q.X, y = q.Y, z = q.Z, w = q.W;
            return new double[]
            {
                (1 - 2 * (y * y + z * z)) * s.X, 2 * (x * y + z * w) * s.X, 2 * (x * z - y * w) * s.X, 0,
                2 * (x * y - z * w) * s.Y, (1 - 2 * (x * x + z * z)) * s.Y, 2 * (y * z + x * w) * s.Y, 0,
                2 * (x * z + y * w) * s.Z, 2 * (y * z - x * w) * s.Z, (1 - 2 * (x * x + y * y)) * s.Z, 0,
                t.X, t.Y, t.Z, 1
            };
        }

        /// <summary>
        /// Angles (radians) of a rotation matrix R = Rx * Ry * Rz, the "XYZ" order the page
        /// turns back into a rotation.
        /// </summary>
        public static V3 EulerXYZ(double[] m)
        {
            double m11 = m[0], m12 = m[4], m13 = m[8], m22 = m[5], m23 = m[9], m32 = m[6], m33 = m[10];
            double y = Math.Asin(Math.Max(-1, Math.Min(1, m13)));
            if (Math.Abs(m13) < 0.9999999)
                return new V3(Math.Atan2(-m23, m33), y, Math.Atan2(-m12, m11));
            return new V3(Math.Atan2(m32, m22), y, 0);
        }
    }
}
