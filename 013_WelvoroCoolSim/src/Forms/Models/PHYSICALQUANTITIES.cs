namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// Names of the physical quantities of the units system (UnitsConversions.xml) that the
    /// sensor editors convert.
    /// </summary>
    public static class PHYSICALQUANTITIES
    {
        public const string Length = "Length";
    }
}
