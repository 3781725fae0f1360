/*
 * Axis label styles: integer or alphabet, each forward or reversed.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    public enum AxisLabelType
    {
        Integer,
        IntegerReverse,
        Alphabet,
        AlphabetReverse
    }
}
