/*
 * Operator codes: None is 0, the built-in operators run from 1 to 10, and six custom slots take
 * 1001 to 1006.
 */
namespace Welvoro.Comm.Extensions
{
    public enum OperatorType
    {
        None = 0,

        Not = 1,
        Or = 2,
        And = 3,
        Equals = 4,
        GreaterThan = 5,
        LessThan = 6,
        GreaterEqual = 7,
        LessEqual = 8,
        NotEqualTo = 9,
        SpecTest = 10,

        Custom01 = 1001,
        Custom02 = 1002,
        Custom03 = 1003,
        Custom04 = 1004,
        Custom05 = 1005,
        Custom06 = 1006,
    }
}
