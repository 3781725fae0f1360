/*
 * Writes an indented, line-based model text and supplies numeric helpers for its values.
 * StartObject/EndObject and StartShape/EndShape set the shared m_indentLevel, and PrintIndented
 * and PrintLevel prefix each printed line with that many copies of Indent. Object headers run
 * through ConvertName, and SetAngle turns an angle into rounded direction components as strings.
 * GetPoint1 gives a box's lower corner from its centre and size.
 */
using System;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Utils;
using System.Windows.Forms;
namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {

        void PlenumWallThermal(dynamic room)
        {
            // The two thermal lines are printed only when Py.Truth finds AllWalls.Value true; they
            // use whatever indent level the caller has set.
            if (Py.Truth(room.AllWalls.Value))
            {
                PrintIndented($"current_stype quad");
                PrintIndented($"thermal_rtype reftemp");
            }
        }

        // convert -0 to 0
        static double RoundZero(double x)
        {
            // Negative zero compares equal to 0, so it is replaced by a positive zero and never
            // prints with a minus sign.
            return x != 0 ? x : 0;
        }
        /// <summary>
        /// Returns six strings, the first three repeated in the last three apart from the fourth,
        /// which is rounded differently on plane 0; any plane other than 0 or 2 throws.
        /// </summary>
        static (string, string, string, string, string, string) SetAngle(int plane, double angle)
        {
            if (plane == 0)
            {
                var a = 0.0;
                // An angle of 0 would make tan(b) zero and the 1/tan² term divide by zero, so a
                // tiny angle is used instead.
                var b = angle == 0 ? 0.0001 : angle;
                // With a fixed at 0 the tan(a) term is 0, leaving 1/sqrt(1+cot²b), the size of sin
                // b; angle 45 gives 0.7071.
                var normalVelocity = Py.Div(1, Py.Sqrt(1 + Py.Pow(Math.Tan(a * Math.PI / 180), 2) + Py.Div(1, Py.Pow(Math.Tan(b * Math.PI / 180), 2))));
                // Where sine is negative the magnitude is negated, so n0 carries the sign of sin
                // b.
                if ((b > 180 && b < 360) || (b < 0 && b > -180))
                {
                    normalVelocity = -normalVelocity;
                }
                var n0 = Py.Str(RoundZero(Py.Round(normalVelocity, 4)));
                // normalVelocity/tan(b) works out to cos b, and n2 is 0 because tan(a) is 0.
                var n1 = Py.Str(RoundZero(Py.Round(Py.Div(normalVelocity, Math.Tan(b * Math.PI / 180)), 4)));
                var n2 = Py.Str(RoundZero(Py.Round(normalVelocity * Math.Tan(a * Math.PI / 180), 4)));
                // The fourth value repeats the first at two decimals instead of four.
                var velVector1 = Py.Str(RoundZero(Py.Round(normalVelocity, 2)));
                return (n0, n1, n2, velVector1, n1, n2);
            }
            else if (plane == 2)
            {
                var a = angle;
                var b = 0.000001;
                double tana;
                // Angles at multiples of 180 have a zero tangent, so a small positive tana keeps
                // the later divisions by tana finite.
                if (a == 0 || a == 180 || a == 360 || a == -180 || a == -360)
                {
                    tana = 1.7453292519943297e-07;
                }
                else
                {
                    tana = Math.Tan((a * Math.PI / 180));
                }
                var tanb = Math.Tan((b * Math.PI / 180));
                // tana is already a tangent, so it is used directly.
                var normalVelocity = Py.Div(1, Py.Sqrt(1 + Py.Div(1, Py.Pow(tana * Math.Cos(tanb), 2))));

                // As on plane 0, the magnitude is sin a and is negated where sine is negative; a =
                // 30 gives 0.5.
                if ((a > 180 && a < 360) || (a < 0 && a > -180))
                {
                    normalVelocity = -normalVelocity;
                }

                var velVector0 = Py.Str(RoundZero(Py.Round(normalVelocity, 4)));
                var velVector1 = Py.Str(RoundZero(Py.Round(Py.Div(normalVelocity * tanb, tana), 4)));
                // velVector2 works out to cos a, while velVector1 is scaled by the tiny tanb and
                // rounds to about 0.
                var velVector2 = Py.Str(RoundZero(Py.Round(Py.Div(normalVelocity, tana), 4)));

                // The components go out as (sin, cos, ≈0): the second and third slots take
                // velVector2 and velVector1 in that order.
                return (velVector0, velVector2, velVector1, velVector0, velVector2, velVector1);
            }
            throw new ArgumentOutOfRangeException(nameof(plane));
        }

        static object HandleNumber(object num)
        {
            var x = Convert.ToDouble(num);

            // round tiny number to zero in model example
            var tiny = 0.0000005;
            // Values with magnitude under 5e-7 come back as integer 0; other values come back as
            // the unconverted input object.
            if (Math.Abs(x) - tiny < 0.0)
            {
                return 0;
            }
            return num;
        }

        static string ConvertName(string inputName)
        {
            return Welvoro.CoolSim.Forms.Models.RackLayout.SolverName(inputName);
        }
        
        void PrintLevel(int level, string value)
        {
            var s = "";
            for (var i = 0; i < level; ++i)
            {
                s += Indent;
            }
            s += value;
            Print(s);
        }

        void PrintIndented(string value)
        {
            PrintLevel(m_indentLevel, value);
        }

        void StartObject(string objectType, string name, string groups)
        {
            // Objects always start at level 0, with the groups line and all contents at level 1.
            m_indentLevel = 0;

            var headerStr = $"object {objectType}";
            // An empty name leaves the header as just "object" and its type.
            if (name != "")
            {
                headerStr += $" \"{ConvertName(name)}\"";
            }

            PrintIndented(headerStr);
            m_indentLevel += 1;
            if (groups != "")
            {
                PrintIndented($"groups {groups}");
            }
        }

        void EndObject()
        {
            m_indentLevel = 0;

            PrintIndented($"end object");
            // The blank line separates consecutive objects.
            Print("");
        }

        void StartShape(string shapeType, string shapeMeshType)
        {
            // A shape header is always at level 1 and its contents at level 2, whatever the
            // previous level was.
            m_indentLevel = 1;

            var headerStr = $"shape {shapeType} {shapeMeshType}";
            PrintIndented(headerStr);
            m_indentLevel += 1;
        }
        void EndShape()
        {
            m_indentLevel = 1;

            PrintIndented($"end shape");
        }

        static double GetPoint1(dynamic geomComm, int index)
        {
            // Centre minus half the size gives the lower bound on that axis; translation 2 and
            // size 4 give 0.
            return geomComm.Transform.Translation[index].Value - geomComm.Size[index].Value * 0.5;
        }
    }
}
