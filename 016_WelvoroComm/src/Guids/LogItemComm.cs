/*
 * Records one log entry as a document: incident data, stack trace, and the path and data of the
 * object it came from, each a plain auto-property.
 */
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Guids
{
    public class LogItemComm : DocumentComm, ILogItemComm
	{
	    public string IncidentData { get; set; }
	    public string StackTrace { get; set; }
	    public string OriginatingObjectPath { get; set; }
	    public string OriginatingObjectData { get; set; }
		public LogItemComm() : base() { }
    }
}
