// Stands in for the simulation platform's desktop REST API (/api/v1/desktop/...), which
// Welvoro.CoolSimRSFLib's PlatformDesktop and PlatformApi call. It issues no token: a sign-in is
// refused as a wrong user name or password, and every account and job call (me, jobs, runs,
// status, cancel, result.zip) is answered as to a caller that is not signed in. The version check,
// which needs no account, is answered with the version the caller names in its User-Agent.

using System;
using System.Net;
using System.Text.RegularExpressions;

namespace CoolSimServices
{
    public static class PlatformService
    {
        private const string Json = "application/json";

        public static void Answer(HttpListenerContext context, string path)
        {
            HttpListenerRequest request = context.Request;
            HttpListenerResponse response = context.Response;
            string method = request.HttpMethod;

            if (path == "/api/v1/desktop/token/")
            {
                if (method != "POST")
                    Server.Reply(response, 405, Json, "{\"detail\":\"Method \\\"" + method + "\\\" not allowed.\"}");
                else
                    Server.Reply(response, 400, Json, "{\"non_field_errors\":[\"Unable to log in with provided credentials.\"]}");
                return;
            }
            if (path == "/api/v1/desktop/version/" && method == "GET")
            {
                Server.Reply(response, 200, Json, "{\"latest\":\"" + callerVersion(request.UserAgent)
                    + "\",\"download_url\":\"https://app.thermalruns.example/download/\"}");
                return;
            }
            if (path.StartsWith("/api/v1/desktop/", StringComparison.Ordinal))
            {
                // No token is ever issued, so none is valid.
                bool sent = !string.IsNullOrEmpty(request.Headers["Authorization"]);
                response.AddHeader("WWW-Authenticate", "Token");
                Server.Reply(response, 401, Json, sent ? "{\"detail\":\"Invalid token.\"}"
                                                       : "{\"detail\":\"Authentication credentials were not provided.\"}");
                return;
            }
            Server.Reply(response, 404, Json, "{\"detail\":\"Not found.\"}");
        }

        /// <summary>The version in "CoolSimDesktop/5.4", else 5.4, the one the client sends.</summary>
        private static string callerVersion(string userAgent)
        {
            Match match = Regex.Match(userAgent ?? string.Empty, @"CoolSimDesktop/([0-9]+(\.[0-9]+)*)");
            return match.Success ? match.Groups[1].Value : "5.4";
        }
    }
}
