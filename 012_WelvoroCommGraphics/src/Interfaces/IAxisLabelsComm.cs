/*
 * Contract for a geometry object with labelled X and Z axes. Each axis exposes a start, spacing,
 * count and label list, maps a position to a label, and has a settable label type and start index.
 */
using System.Collections.Generic;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Graphics.Interfaces
{
    public interface IAxisLabelsComm : IGeometryComm
    {
        double GetXAxisStart();
        double GetXAxisSpacing();
        int GetXAxisCount();
        double GetZAxisStart();
        double GetZAxisSpacing();
        int GetZAxisCount();
        List<string> GetXAxisLabels();
        List<string> GetZAxisLabels();
        string GetXAxisLabel(double x_pos);
        string GetZAxisLabel(double z_pos);
        AxisLabelType XAxisLabelType { get; set; }
        int XAxisLabelStartIndex { get; set; }
        AxisLabelType ZAxisLabelType { get; set; }
        int ZAxisLabelStartIndex { get; set; }
    }
}
