/*
 * Abstract document base implementing the empty IReportBaseComm interface; its protected
 * constructor allows only subclasses to create it.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Guids
{
    public interface IReportBaseComm : IDocumentComm
    {
    }

    public abstract class ReportBaseComm : DocumentComm, IReportBaseComm
    {
        protected ReportBaseComm()
        {
        }
    }
}
