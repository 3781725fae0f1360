
namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// An expression that is written out as SQL.
    /// </summary>
    public interface ISQLExpressionComm : IExpressionComm
    {
        bool IsDatabaseField { get; set; }
    }
}
