namespace Welvoro.CoolSim.Forms.CanvasCtrl.Utils
{
    /// <summary>
    /// A point of the canvas drawing in drawing units (not screen pixels).
    /// </summary>
    public struct UnitPoint
    {
        public double X;
        public double Y;

        public UnitPoint(double x, double y)
        {
            X = x;
            Y = y;
        }
    }
}
