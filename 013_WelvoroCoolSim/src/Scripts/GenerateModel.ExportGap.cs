/*
 * Emits a rack gap into the model as quad-shaped objects: a plate on the gap's near face, and a
 * wall on its far face only for the row's end rack. Each face position is the rack's translation
 * plus the gap's translation along one axis, offset by half the gap's size. Each
 * StartObject/StartShape pair is closed by EndShape/EndObject in reverse order.
 */
using System.Security;
using System.Windows.Forms;
using System.Xml.XPath;
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Interfaces;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.Graphics.Interfaces;
using Welvoro.RSFLib;
namespace Welvoro.CoolSim.Scripts
{
	public partial class GenerateModel : CompiledScriptEntry
	{
        /// <summary>
        /// Writes the gap's near face as a plate, and a wall at its far face only when the rack's
        /// position across the row equals lastRackRowCheck, so the end rack of a row closes the gap.
        /// </summary>
        void ExportGap(dynamic gap, dynamic rack, dynamic rackrow, string name, string group, double lastRackRowCheck)
        {
            int uFaceDir = GetPlaneFromNormalComm(gap["Front Direction"]);
            int planeFlag = 0;
            // planeFlag picks the axis component: 2 when the front direction maps to 0, otherwise
            // 0.
            if (uFaceDir == 0) { planeFlag = 2; }
            StartObject("plate", name + "_Wall_1", "");
            StartShape("body_shape", "shape_quad");
            // Near face: for a rack at 3, a gap offset of 1 and a size of 0.6, this gives 3 + 1 -
            // 0.3 = 3.7.
            double facePosition = rack.Transform.Translation[planeFlag].Value + gap.Transform.Translation[planeFlag].Value - 0.5 * gap.Size[planeFlag].Value;
            if (uFaceDir == 0) //x
            {
                // Only the plane value differs between the two branches.
                SetFaceValuesParented(rack, gap, planeFlag, facePosition, "volume_flag {1} split_flag {0} plate_flag {1} diff_flag {0} plane {2} iradius {0} thickness {0}");
            }
            else
            {
                SetFaceValuesParented(rack, gap, planeFlag, facePosition, "volume_flag {1} split_flag {0} plate_flag {1} diff_flag {0} plane {0} iradius {0} thickness {0}");
            }
            EndShape();
            EndObject();

            // Stays 0 when the direction is neither 2 nor 0, so the wall is then written only if
            // lastRackRowCheck is also 0.
            double lastGapRackRowCheck = 0;
            if (uFaceDir == 2)
            {
                lastGapRackRowCheck = rack.Transform.Translation.X.Value;
            }
            else if (uFaceDir == 0)
            {
                lastGapRackRowCheck = rack.Transform.Translation.Z.Value;
            }
            // Exact double equality, so both coordinates must match precisely.
            if (lastRackRowCheck == lastGapRackRowCheck)
            {
                StartObject("wall", name + "_Wall_2", "");
                StartShape("body_shape", "shape_quad");
                // Far face uses the same sum plus half the size, so the earlier example gives 4.3.
                facePosition = rack.Transform.Translation[planeFlag].Value + gap.Transform.Translation[planeFlag].Value + 0.5 * gap.Size[planeFlag].Value;
                if (uFaceDir == 0) //x
                {
                    SetFaceValuesParented(rack, gap, planeFlag, facePosition, "volume_flag {1} split_flag {0} plate_flag {1} diff_flag {0} plane {2} iradius {0} thickness {0}");
                }
                else
                {
                    SetFaceValuesParented(rack, gap, planeFlag, facePosition, "volume_flag {1} split_flag {0} plate_flag {1} diff_flag {0} plane {0} iradius {0} thickness {0}");
                }
                EndShape();
                EndObject();
            }
        }
	}
}
