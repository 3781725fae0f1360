/*
 * Builds two three-coordinate points from a geometry object and passes them, with the extra text,
 * to PrintSetval. The two methods differ only in where the points come from.
 */
using Welvoro.Comm;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Graphics;
using System.Linq;
using Welvoro.CoolSim;
namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
        private void SetValues(dynamic geomComm, string additionalValues)
        {
            // Indices 0, 1 and 2 each select one axis, so both arrays keep the same axis order.
            dynamic[] point1 = new dynamic[] { GetPoint1(geomComm, 0), GetPoint1(geomComm, 1), GetPoint1(geomComm, 2) };
            dynamic[] point2 = new dynamic[] { GetPoint2(geomComm, 0), GetPoint2(geomComm, 1), GetPoint2(geomComm, 2) };
            PrintSetval(point1, point2, additionalValues);
        }

        private void SetBaffleValues(dynamic geomComm, string additionalValues)
        {
            // Element 0 of the result becomes the first point and element 1 the second, each read
            // through First, Second and Third.
            dynamic geomLatest = geomComm.GetRotatedBaffleMinMaxPoints();
            dynamic[] minPoint = new dynamic[] { geomLatest[0].First, geomLatest[0].Second, geomLatest[0].Third };
            dynamic[] maxPoint = new dynamic[] { geomLatest[1].First, geomLatest[1].Second, geomLatest[1].Third };
            PrintSetval(minPoint, maxPoint, additionalValues);
        }

    }
}
