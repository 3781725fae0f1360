// Stands in for the old CoolSim simulation SOAP service (RSFInterface.php, RPC/encoded) that
// Welvoro.CoolSimRSFLib's NewCoolSimService.CoolSim proxy calls, and for its upload and download
// pages under /view/. It knows no account: a sign-in is answered "-1" (wrong user name or
// password), the subscription check "301" (no subscription), the job-slot check "0", and every job
// call (create, status, running-job list, download, kill) "-1", as to a caller that is not signed
// in. The upload and download pages refuse with 403.

using System;
using System.Net;
using System.Security;
using System.Text;
using System.Xml;

namespace CoolSimServices
{
    public static class LegacyService
    {
        public static void Answer(HttpListenerContext context, string path, byte[] body)
        {
            HttpListenerResponse response = context.Response;
            if (path.StartsWith("/view/", StringComparison.OrdinalIgnoreCase))
            {
                Server.Reply(response, 403, "text/plain", "-1");
                return;
            }

            XmlElement call = SoapCall.Read(body);
            if (call == null)
            {
                Server.Reply(response, 500, "text/xml", SoapCall.Fault("Client", "No SOAP request."));
                return;
            }
            string result;
            switch (call.LocalName)
            {
                case "authenticationProcess":
                case "authenticationProcess_New":
                    result = "-1";
                    break;
                case "isUserSubscriber":
                    result = "301";
                    break;
                case "userAllowJobStatus":
                    result = "0";
                    break;
                case "createProject":
                case "createProject_CS_4_5_Above":
                case "createProject_Post":
                case "createEnergyProject":
                case "jobStatus":
                case "jobStatus_Post":
                case "bindRunningJobGrid":
                case "bindRunningJobGrid_CS_4_5_Above":
                case "downloadFile":
                case "downloadFile_Post":
                case "downloadFile_Energy":
                case "killProjectCSClient":
                    result = "-1";
                    break;
                default:
                    Server.Reply(response, 500, "text/xml", SoapCall.Fault("Client", "Unknown operation " + call.LocalName + "."));
                    return;
            }
            Server.Reply(response, 200, "text/xml", SoapCall.Response(call,
                "<return xsi:type=\"xsd:string\">" + SecurityElement.Escape(result) + "</return>"));
        }
    }

    /// <summary>Reads an RPC/encoded SOAP request and writes its answer.</summary>
    public static class SoapCall
    {
        public const string Envelope = "http://schemas.xmlsoap.org/soap/envelope/";

        /// <summary>The operation element inside the request's Body, or null.</summary>
        public static XmlElement Read(byte[] body)
        {
            try
            {
                XmlDocument document = new XmlDocument();
                document.LoadXml(Encoding.UTF8.GetString(body).TrimStart('\uFEFF'));
                XmlNodeList bodies = document.GetElementsByTagName("Body", Envelope);
                if (bodies.Count == 0)
                    return null;
                foreach (XmlNode node in bodies[0].ChildNodes)
                {
                    if (node is XmlElement)
                        return (XmlElement)node;
                }
            }
            catch (XmlException)
            {
            }
            return null;
        }

        public static string Response(XmlElement call, string parts)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<SOAP-ENV:Envelope xmlns:SOAP-ENV=\"" + Envelope + "\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\""
                + " xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:SOAP-ENC=\"http://schemas.xmlsoap.org/soap/encoding/\""
                + " SOAP-ENV:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\"><SOAP-ENV:Body>"
                + "<ns1:" + call.LocalName + "Response xmlns:ns1=\"" + call.NamespaceURI + "\">" + parts
                + "</ns1:" + call.LocalName + "Response></SOAP-ENV:Body></SOAP-ENV:Envelope>";
        }

        public static string Fault(string code, string text)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<SOAP-ENV:Envelope xmlns:SOAP-ENV=\"" + Envelope + "\"><SOAP-ENV:Body><SOAP-ENV:Fault>"
                + "<faultcode>SOAP-ENV:" + code + "</faultcode><faultstring>" + SecurityElement.Escape(text) + "</faultstring>"
                + "</SOAP-ENV:Fault></SOAP-ENV:Body></SOAP-ENV:Envelope>";
        }
    }
}
