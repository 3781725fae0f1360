/*
 * Contract for a document that records command events, with a flag marking whether an event is
 * localized.
 */
namespace Welvoro.Comm.Commands
{
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Containers;
    using Welvoro.Comm.Extensions;

    

    #region IRecorderComm
        public interface IRecorderComm : IDocumentComm, IFileConnect
        {
           void RecordCommandEvent(ICommBase sender, CommandEventArgs args, bool isLocalized);
        }
    #endregion
}
