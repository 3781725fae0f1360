/*
 * Copies one stream into another asynchronously with the Begin/End pattern, chaining each read to
 * a write of the same bytes and each finished write to the next read. The completion callback is
 * posted through an AsyncOperation captured when the copy starts, so it runs on the caller's
 * synchronization context when one exists.
 */
using System;
using System.ComponentModel;
using System.IO;

namespace Welvoro.Comm.Utils
{
    public static class ThreadUtilities
    {
        public static void CopyStreamToStream(Stream source, Stream destination, Action<Stream, Stream, Exception> completed)
        {
            // One 4096-byte buffer serves the whole copy. Only one read or write is pending at a
            // time, so two operations never use it at once.
            var buffer = new byte[0x1000];
            var asyncOp = AsyncOperationManager.CreateOperation(null);
            Action<Exception> done = e =>
            {
                if (completed != null)
                    asyncOp.Post(delegate { completed(source, destination, e); }, null);
            };

            AsyncCallback rc = null;
            rc = readResult =>
            {
                try
                {
                    var read = source.EndRead(readResult);
                    if (read > 0)
                    {
                        destination.BeginWrite(buffer, 0, read, writeResult =>
                        {
                            try
                            {
                                destination.EndWrite(writeResult);
                                source.BeginRead(buffer, 0, buffer.Length, rc, null);
                            }
                            catch (Exception ex)
                            {
                                done(ex);
                            }
                        }, null);
                    }
                    else
                        done(null);
                }
                catch (Exception ex)
                {
                    done(ex);
                }
            };

            //Kick off the first read, the rest is automatic
            source.BeginRead(buffer, 0, buffer.Length, rc, null);
        }
    }
}
