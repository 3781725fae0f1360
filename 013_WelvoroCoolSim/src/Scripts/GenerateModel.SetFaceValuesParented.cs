/*
 * Offsets two child points by the parent's translation, pins both onto one face plane and passes
 * the pair to PrintSetval.
 */
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        private void SetFaceValuesParented(dynamic parentComm, dynamic childComm, int faceIndex, dynamic faceValue, string additionalValues)
        {
            dynamic translation = parentComm.Transform.Translation;
            // Each coordinate is the parent translation component plus the child's first point on
            // that axis.
            dynamic[] edge10 =
                        new dynamic[]
                        {
                                            translation[0].Value + GetPoint1(childComm, 0),
                                            translation[1].Value + GetPoint1(childComm, 1),
                                            translation[2].Value + GetPoint1(childComm, 2)
                        };
            // This replaces the summed coordinate on the axis chosen by faceIndex. If Axis returns
            // 2 and faceValue is 5, z becomes 5 while x and y keep their sums.
            edge10[Axis(faceIndex)] = faceValue;
            dynamic[] edge21 =
                        new dynamic[]
                        {
                                            translation[0].Value + GetPoint2(childComm, 0),
                                            translation[1].Value + GetPoint2(childComm, 1),
                                            translation[2].Value + GetPoint2(childComm, 2)
                        };
            // Both points get the same value, so they share the face plane.
            edge21[Axis(faceIndex)] = faceValue;
            PrintSetval(edge10, edge21, additionalValues);
        }
    }
}
