// Stands in for the solver (RSF) SOAP service MsgApi (RPC/encoded, files as DIME attachments)
// that Welvoro.RSFLib's MsgApiService and DIME call. It opens no session: connect is refused
// with status 1 (wrong user name or password), and every other call the client makes is answered
// with status 2 (no such session), as to a caller that is not signed in; out values are empty.

using System;
using System.Collections.Generic;
using System.Net;
using System.Text;
using System.Xml;

namespace CoolSimServices
{
    public static class SolverService
    {
        public const int WrongUserOrPassword = 1;
        public const int NoSession = 2;

        /// <summary>The out values of the calls the client makes, as name and type.</summary>
        private static readonly Dictionary<string, string[]> s_outs = new Dictionary<string, string[]>
        {
            { "connect", new[] { "sessionId", "string" } },
            { "GetAccountBalance", new[] { "balance", "float" } },
            { "projectCreate", new[] { "projectId", "int" } },
            { "projectFind", new[] { "projectId", "int" } },
            { "projectList", new[] { "projects", "array" } },
            { "fileList", new[] { "files", "array" } },
            { "jobCreate", new[] { "jobId", "int" } },
            { "jobList", new[] { "jobs", "array" } },
            { "queueFind", new[] { "queueId", "int" } },
            { "checkSession", new string[0] },
            { "disconnect", new string[0] },
            { "projectDelete", new string[0] },
            { "fileDelete", new string[0] },
            { "fileUpload", new string[0] },
            { "fileDownload", new string[0] },
            { "jobKill", new string[0] },
            { "jobSubmit", new string[0] },
            { "jobSetUserInfo", new string[0] },
        };

        /// <summary>The calls that answer with a structure, and its type.</summary>
        private static readonly Dictionary<string, string> s_structs = new Dictionary<string, string>
        {
            { "jobInfo", "JobInfoStruct" },
            { "fileRead", "FileReadStruct" },
        };

        public static void Answer(HttpListenerContext context, byte[] body)
        {
            HttpListenerResponse response = context.Response;
            bool dime = (context.Request.ContentType ?? string.Empty).StartsWith("application/dime", StringComparison.OrdinalIgnoreCase);
            XmlElement call = SoapCall.Read(dime ? firstRecord(body) : body);
            if (call == null)
            {
                Server.Reply(response, 500, "text/xml", SoapCall.Fault("Client", "No SOAP request."));
                return;
            }

            string name = call.LocalName;
            int status = name == "connect" ? WrongUserOrPassword : NoSession;
            string message = status == WrongUserOrPassword ? "Wrong user name or password." : "Not signed in.";
            StringBuilder parts = new StringBuilder();
            string[] outs;
            string structure;
            if (s_outs.TryGetValue(name, out outs))
            {
                parts.Append("<status xsi:type=\"xsd:int\">" + status + "</status>");
                for (int i = 0; i < outs.Length; i += 2)
                {
                    if (outs[i + 1] == "int" || outs[i + 1] == "float")
                        parts.Append("<" + outs[i] + " xsi:type=\"xsd:" + outs[i + 1] + "\">0</" + outs[i] + ">");
                    else
                        parts.Append("<" + outs[i] + " xsi:nil=\"true\"/>");
                }
            }
            else if (s_structs.TryGetValue(name, out structure))
            {
                parts.Append("<results xsi:type=\"q2:" + structure + "\" xmlns:q2=\"http://api1.delise.com\">"
                    + "<status xsi:type=\"xsd:int\">" + status + "</status>"
                    + "<errmsg xsi:type=\"xsd:string\">" + message + "</errmsg></results>");
            }
            else
            {
                Server.Reply(response, 500, "text/xml", SoapCall.Fault("Client", "Unknown operation " + name + "."));
                return;
            }
            Server.Reply(response, 200, "text/xml", SoapCall.Response(call, parts.ToString()));
        }

        /// <summary>The payload of a DIME message's first record: the SOAP envelope.</summary>
        private static byte[] firstRecord(byte[] message)
        {
            if (message.Length < 12)
                return new byte[0];
            int skip = 12 + padded((message[2] << 8) | message[3]) + padded((message[4] << 8) | message[5])
                          + padded((message[6] << 8) | message[7]);
            int length = (message[8] << 24) | (message[9] << 16) | (message[10] << 8) | message[11];
            byte[] data = new byte[Math.Max(0, Math.Min(length, message.Length - skip))];
            Array.Copy(message, skip, data, 0, data.Length);
            return data;
        }

        private static int padded(int length)
        {
            return (length + 3) & ~3;
        }
    }
}
