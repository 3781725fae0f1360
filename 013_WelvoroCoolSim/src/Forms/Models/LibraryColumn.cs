/*
 * Describes how one component column is shown: key, label, header, units, numeric and grid flags.
 * Fields and Scale are internal, and Scale starts at 1.0.
 */
namespace Welvoro.CoolSim.Forms.Models
{
    /// <summary>
    /// One column shown for a component.
    /// </summary>
    public sealed class LibraryColumn
    {
        internal int[]  Fields;
        internal double Scale = 1.0;

        public string Key     { get; internal set; }
        public string Label   { get; internal set; }
        public string Header  { get; internal set; }
        public string Units   { get; internal set; }
        public bool   IsNumber { get; internal set; }
        public bool   InGrid   { get; internal set; }
    }
}
