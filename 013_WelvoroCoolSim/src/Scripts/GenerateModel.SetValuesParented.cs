/*
 * Shifts two per-axis points taken from the child by the parent's translation and passes both
 * triples, with the extra text, to PrintSetval.
 */
using System.Diagnostics.CodeAnalysis;
using System.Drawing.Drawing2D;
using System.Windows.Forms;
using Welvoro.Comm;
using Welvoro.Comm.Utils;
using Welvoro.RSFLib;
using Microsoft.VisualBasic;
using Constants = Microsoft.VisualBasic.Constants;
namespace Welvoro.CoolSim.Scripts
{
	public partial class GenerateModel : CompiledScriptEntry
	{
/// <summary>
/// Set parameters from geometry
/// </summary>
private void SetValuesParented(dynamic parentComm, dynamic childComm, string additionalValues) {
var translation = parentComm.Transform.Translation;
// Axis indices 0 to 2 line up, so a parent x translation of 5 and child x of 2 gives 7.
var values1 = new dynamic[3] { translation[0].Value + GetPoint1(childComm, 0), translation[1].Value + GetPoint1(childComm, 1), translation[2].Value + GetPoint1(childComm, 2) };
var values2 = new dynamic[3] { translation[0].Value + GetPoint2(childComm, 0), translation[1].Value + GetPoint2(childComm, 1), translation[2].Value + GetPoint2(childComm, 2) };
PrintSetval(values1, values2, additionalValues);
}
}
}
