/*
 * Message kinds with fixed values 0 to 13; Notice, at 0, is the default.
 */
namespace Welvoro.Comm.Extensions
{
    public enum MessageKey
    {
        Notice = 0, Warning = 1, Warning2 = 2, Warning3 = 3, Error = 4, InternalError = 5, SevereError = 6, 
        Journal = 7, News = 8, News2 = 9, News3 = 10, StatusUpdate = 11, ProgressUpdate = 12, UserCancel = 13
    }
}
