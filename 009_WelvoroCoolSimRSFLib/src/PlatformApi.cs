// PlatformApi - the platform's JSON endpoints over HTTPS.
//
// A standalone, self-contained client. It does NOT share a channel, a header,
// an auth value or a code path with the legacy SOAP service in
// CoolSimRSFInterface.cs. Cookies are not used at all: requests go out as
// "Authorization: Token <key>" and get their answers back in the response
// body (PlatformJson).
//
// Everything here is synchronous and throws nothing: the caller tests
// reachability (PlatformReply.Reached) separately from the status - because
// "could not connect" and "rejected" are different facts.

using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Net.Http;
using System.Net.Http.Headers;
using System.Text;
using System.Threading;
using System.Threading.Tasks;

namespace Welvoro.CoolSimRSFLib
{
    /// <summary>
    /// The outcome of one request.
    ///
    /// <c>Reached</c> is the transport verdict: true a reply came back - whatever
    /// its status; false nothing useful happened (offline, timed out, refused,
    /// TLS failed), so <c>Status</c> and <c>Body</c> are meaningless.
    /// Callers test <c>Reached</c> FIRST and only then <c>Status</c>/<c>Body</c>.
    /// </summary>
    public sealed class PlatformReply
    {
        public bool Reached;
        public int Status;
        /// <summary>
        /// Zero when Retry-After is absent or given as a date, since only Delta is read. The value
        /// is rounded up, so 1.2 seconds becomes 2.
        /// </summary>
        public int RetryAfterSeconds;
        /// <summary>The reply body as text; empty on a failed send.</summary>
        public string Body = string.Empty;

        /// <summary>A reply came back AND it is a success (2xx).</summary>
        public bool Ok
        {
            get { return Reached && Status >= 200 && Status < 300; }
        }
    }

    /// <summary>
    /// The platform's HTTP client - one shared, reused, blocking client
    /// for the whole process.
    ///
    /// Point <c>Handler</c> at a fake handler to keep requests off the network.
    /// </summary>
    public static class PlatformApi
    {
        /// <summary>The platform base address; COOLSIM_PLATFORM_URL overrides it
        /// (a trailing slash is stripped).</summary>
        public const string DefaultBaseUrl = "https://platform.example";

        /// <summary>Latest-version probe; short so a dead network fails fast.</summary>
        public static readonly TimeSpan ProbeTimeout = TimeSpan.FromSeconds(10);
        /// <summary>An ordinary call.</summary>
        public static readonly TimeSpan CallTimeout = TimeSpan.FromSeconds(30);
        /// <summary>Uploads and downloads move archives, not JSON.</summary>
        public static readonly TimeSpan UploadTimeout = TimeSpan.FromMinutes(20);
        /// <summary>
        /// Same limit as uploads.
        /// </summary>
        public static readonly TimeSpan DownloadTimeout = TimeSpan.FromMinutes(20);

        /// <summary>The swappable transport; null runs the platform default.</summary>
        public static HttpMessageHandler Handler;

        /// <summary>
        /// s_lock guards both fields below. s_clientHandler records which Handler the current
        /// s_client was built with.
        /// </summary>
        private static readonly object s_lock = new object();
        private static HttpClient s_client;
        private static HttpMessageHandler s_clientHandler;

        /// <summary>The platform root with no trailing slash.</summary>
        public static string BaseUrl
        {
            get
            {
                string url = Environment.GetEnvironmentVariable("COOLSIM_PLATFORM_URL");
                return (string.IsNullOrWhiteSpace(url) ? DefaultBaseUrl : url.Trim()).TrimEnd('/');
            }
        }

        public static PlatformReply Get(string path, string token, TimeSpan timeout)
        {
            return Send(HttpMethod.Get, path, token, null, timeout);
        }

        public static PlatformReply PostJson(string path, string token, string json, TimeSpan timeout)
        {
            // A null json is sent as an empty object.
            return Send(
                HttpMethod.Post,
                path,
                token,
                new StringContent(json ?? "{}", Encoding.UTF8, "application/json"),
                timeout);
        }

        /// <summary>Returns the first known top-level message in an error body.</summary>
        public static string ErrorText(string body)
        {
            // A body that is not a JSON object (array, plain text, empty) yields null.
            Dictionary<string, object> values = PlatformJson.Parse(body) as Dictionary<string, object>;
            if (values == null)
            {
                return null;
            }
            // The well-known keys first, then any value that carries text.
            foreach (string key in new string[] { "error", "detail", "non_field_errors" })
            {
                object value;
                string text = firstText(values.TryGetValue(key, out value) ? value : null);
                if (!string.IsNullOrEmpty(text))
                {
                    return text;
                }
            }
            // The fallback takes the first value with text, in the dictionary's enumeration order.
            foreach (object value in values.Values)
            {
                string text = firstText(value);
                if (!string.IsNullOrEmpty(text))
                {
                    return text;
                }
            }
            return null;
        }

        /// <summary>
        /// A string is returned trimmed and may be empty; the caller skips that. From a list, only
        /// the first non-blank string item counts. Numbers, objects and nested lists give null.
        /// </summary>
        private static string firstText(object value)
        {
            string text = value as string;
            if (text != null)
            {
                return text.Trim();
            }
            List<object> list = value as List<object>;
            if (list != null)
            {
                foreach (object item in list)
                {
                    string itemText = item as string;
                    if (itemText != null && itemText.Trim().Length > 0)
                    {
                        return itemText.Trim();
                    }
                }
            }
            return null;
        }

        /// <summary>Any method, caller-supplied content (the seam the GET/POST
        /// helpers go through).</summary>
        public static PlatformReply Send(HttpMethod method, string path, string token, HttpContent content, TimeSpan timeout)
        {
            PlatformReply reply = new PlatformReply();
            try
            {
                using (HttpRequestMessage request = newRequest(method, path, token, content))
                using (CancellationTokenSource cancel = new CancellationTokenSource(timeout))
                {
                    HttpClient client = Client();
                    // Running on the thread pool keeps continuations off the caller's
                    // synchronization context, so blocking here from a UI thread does not
                    // deadlock.
                    HttpResponseMessage response = Task.Run(() => client.SendAsync(request, cancel.Token)).GetAwaiter().GetResult();
                    try
                    {
                        reply.Status = (int)response.StatusCode;
                        reply.Body = response.Content == null ? string.Empty
                            : Task.Run(() => response.Content.ReadAsStringAsync()).GetAwaiter().GetResult() ?? string.Empty;
                        // A 2xx answer whose body is not JSON is reported as
                        // 502 (Bad Gateway), so callers treat it as a failure.
                        if (reply.Status >= 200 && reply.Status < 300 && reply.Body.Trim().Length > 0
                            && PlatformJson.Parse(reply.Body) == null)
                        {
                            // For example, a 200 carrying an HTML page becomes 502. An empty 2xx
                            // body, such as a 204, keeps its status.
                            reply.Status = 502;
                        }
                        TimeSpan? retryAfter = response.Headers.RetryAfter == null
                            ? null
                            : response.Headers.RetryAfter.Delta;
                        if (retryAfter.HasValue)
                        {
                            reply.RetryAfterSeconds = (int)Math.Ceiling(retryAfter.Value.TotalSeconds);
                        }
                        // Even a non-2xx answer is a reachable server, so the
                        // verdict is reachability, not success - callers test Ok for that.
                        reply.Reached = true;
                    }
                    finally
                    {
                        if (response != null) response.Dispose();
                    }
                }
            }
            catch (Exception)
            {
                // No answer at all - transport failure, timeout, cancellation.
                reply.Reached = false;
            }
            return reply;
        }

        /// <summary>Streams an authenticated GET into <paramref name="file"/>.
        /// The body is written to a ".part" file first and only moved into place
        /// when it is a real zip archive; anything else is discarded, the status
        /// becomes 502 and the target is left as it was. A non-2xx answer keeps
        /// its body text and writes nothing.</summary>
        public static PlatformReply Download(string path, string token, string file, TimeSpan timeout)
        {
            PlatformReply reply = new PlatformReply();
            // For example, "results.zip" is staged as "results.zip.part". A leftover .part file is
            // overwritten by File.Create.
            string part = file + ".part";
            try
            {
                using (HttpRequestMessage request = newRequest(HttpMethod.Get, path, token, null))
                using (CancellationTokenSource cancel = new CancellationTokenSource(timeout))
                {
                    // The request accepts both JSON (added in newRequest) and zip. An error answer
                    // can then still carry a JSON body.
                    request.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/zip"));
                    HttpClient client = Client();
                    // ResponseHeadersRead streams the archive instead of buffering it. The same
                    // cancel token is passed to CopyToAsync, so the timeout also covers the body.
                    HttpResponseMessage response = Task.Run(
                        () => client.SendAsync(request, HttpCompletionOption.ResponseHeadersRead, cancel.Token)).GetAwaiter().GetResult();
                    try
                    {
                        reply.Status = (int)response.StatusCode;
                        if (reply.Status < 200 || reply.Status >= 300)
                        {
                            reply.Body = response.Content == null ? string.Empty
                                : Task.Run(() => response.Content.ReadAsStringAsync()).GetAwaiter().GetResult() ?? string.Empty;
                            reply.Reached = true;
                            return reply;
                        }

                        using (Stream body = Task.Run(() => response.Content.ReadAsStreamAsync()).GetAwaiter().GetResult())
                        using (FileStream output = File.Create(part))
                        {
                            Task.Run(() => body.CopyToAsync(output, 81920, cancel.Token)).GetAwaiter().GetResult();
                        }

                        // Set before the zip check, so a non-zip reply reads as reached with
                        // status 502.
                        reply.Reached = true;
                        if (!isZip(part))
                        {
                            reply.Status = 502;
                            File.Delete(part);
                            return reply;
                        }
                        // On .NET Framework, File.Move throws if the destination exists, so the
                        // old file is deleted first.
                        if (File.Exists(file))
                        {
                            File.Delete(file);
                        }
                        File.Move(part, file);
                    }
                    finally
                    {
                        if (response != null) response.Dispose();
                    }
                }
            }
            catch (Exception)
            {
                // Refused, timed out or never arrived - the target is exactly
                // as it was, never half a delivery.
                reply.Reached = false;
                // Cleanup is best effort. File.Delete does not throw for a missing file, and other
                // failures are ignored.
                try { File.Delete(part); } catch (Exception) { }
            }
            return reply;
        }

        private static HttpRequestMessage newRequest(HttpMethod method, string path, string token, HttpContent content)
        {
            // The path is appended as it is, so it must begin with "/".
            HttpRequestMessage message = new HttpRequestMessage(method, BaseUrl + path);
            message.Content = content;
            message.Headers.Accept.Add(new MediaTypeWithQualityHeaderValue("application/json"));
            message.Headers.UserAgent.Add(new ProductInfoHeaderValue("CoolSimDesktop", "5.4"));
            // A null or empty token sends no Authorization header.
            if (!string.IsNullOrEmpty(token))
            {
                message.Headers.Authorization = new AuthenticationHeaderValue("Token", token);
            }
            return message;
        }

        /// <summary>True when the file on disk starts with the zip signature
        /// (PK\3\4, or PK\5\6 for an empty archive).</summary>
        private static bool isZip(string file)
        {
            byte[] head = new byte[4];
            using (FileStream stream = File.OpenRead(file))
            {
                // A file shorter than four bytes is never taken as a zip.
                if (stream.Read(head, 0, 4) != 4)
                {
                    return false;
                }
            }
            return head[0] == (byte)'P' && head[1] == (byte)'K'
                && ((head[2] == 3 && head[3] == 4) || (head[2] == 5 && head[3] == 6));
        }

        /// <summary>The one shared client. A client is rebuilt only when the
        /// installed Handler changes.</summary>
        private static HttpClient Client()
        {
            lock (s_lock)
            {
                // A client is rebuilt only when the installed Handler reference changes.
                if (s_client == null || !object.ReferenceEquals(s_clientHandler, Handler))
                {
                    // Redirects are not followed, so the Token header is only
                    // ever sent to the configured host.
                    s_client = Handler == null ? new HttpClient(new HttpClientHandler() { AllowAutoRedirect = false })
                                               : new HttpClient(Handler, false);
                    s_client.Timeout = Timeout.InfiniteTimeSpan; // per-call cancellation governs instead
                    s_clientHandler = Handler;
                }
                return s_client;
            }
        }
    }
}
