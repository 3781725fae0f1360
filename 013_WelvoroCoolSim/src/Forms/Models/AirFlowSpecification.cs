namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// The values of a CRAC's AirFlowSpecificationMethod: a constant flow rate, its fan curve
    /// (Crac.InitializeFanCurveData sets 1) or its VFD data (Crac.InitializeVFDData sets 2).
    /// </summary>
    public enum AirFlowSpecification
    {
        FlowRate = 0,
        FanCurveGenerator = 1,
        VFDDataGenerator = 2
    }
}
