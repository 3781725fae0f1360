/*
 * Builds minimum and maximum three-value arrays, either from a bounding box's corners or from a
 * geometry's two points with one axis pinned to a face value, and passes both to PrintSetval with
 * the extra text.
 */
namespace Welvoro.CoolSim.Scripts
{
    using System.Security.Cryptography;

    using Welvoro.Comm;
    using Welvoro.Comm.Utils;
    using Welvoro.Comm.Graphics;
    using Welvoro.Comm.Graphics.Interfaces;

    /// <summary>
    /// The class containing the execute function to be evaluated.
    /// </summary>
    public partial class GenerateModel : CompiledScriptEntry
    {
        /// <summary>
        /// Corner entries must be indexable 0 to 2 with a Value member; dynamic binding reports any
        /// mismatch only at runtime.
        /// </summary>
        private void SetValuesBoundingBox(dynamic bbox, string additionalValues)
        {
            dynamic mincorner = bbox.MinCorner;
            dynamic maxcorner = bbox.MaxCorner;

            object[] minValues = new object[3]
            {
                mincorner[0].Value,
                mincorner[1].Value,
                mincorner[2].Value
            };

            object[] maxValues = new object[3]
            {
                maxcorner[0].Value,
                maxcorner[1].Value,
                maxcorner[2].Value
            };

            PrintSetval(minValues, maxValues, additionalValues);
        }

        private void SetFaceValues(dynamic geomComm, int faceIndex, dynamic faceValue, string additionalValues)
        {
            object[] minValues = new object[3]
            {
                GetPoint1(geomComm, 0),
                GetPoint1(geomComm, 1),
                GetPoint1(geomComm, 2)
            };

            // Writing faceValue on this axis in both arrays collapses that axis to one value. For
            // example, if Axis returns 2, min[2] and max[2] become equal. An index outside 0 to 2
            // throws.
            minValues[Axis(faceIndex)] = faceValue;

            object[] maxValues = new object[3]
            {
                GetPoint2(geomComm, 0),
                GetPoint2(geomComm, 1),
                GetPoint2(geomComm, 2)
            };

            maxValues[Axis(faceIndex)] = faceValue;

            PrintSetval(minValues, maxValues, additionalValues);
        }
    }
}
