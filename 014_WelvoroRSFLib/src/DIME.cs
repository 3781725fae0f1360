using System;
using System.Collections.Generic;
using System.IO;
using System.Net;
using System.Security;
using System.Text;
using System.Xml;

namespace Welvoro.RSFLib
{
    /// <summary>
    /// Moves files to and from the solver service. The service's fileUpload and fileDownload
    /// operations carry the file itself as an attachment: the SOAP request and its answer travel
    /// as a DIME message (application/dime), whose first record is the SOAP envelope and whose
    /// second record is the file.
    /// </summary>
    public static class DIME
    {
        private const string SoapEnvelopeType = "http://schemas.xmlsoap.org/soap/envelope/";
        private const string ApiNamespace = "http://api1.delise.com";

        // TYPE_T values of a DIME record.
        private const int TypeMedia = 0x01;
        private const int TypeUri = 0x02;

        /// <summary>
        /// Sends FileName (a path) into the project under its file name, overwriting a file of
        /// that name. Returns the service's status: 0 on success.
        /// </summary>
        public static int DoFileUpload(string SessionId, int ProjectId, string FileName, string Url)
        {
            byte[] file = File.ReadAllBytes(FileName);
            string envelope = request("fileUpload",
                param("sessionId", "string", SessionId),
                param("projectId", "int", ProjectId.ToString()),
                param("fileName", "string", Path.GetFileName(FileName)),
                param("overwrite", "int", "1"));
            List<byte[]> answer = send(Url, envelope, file);
            return status(answer[0]);
        }

        /// <summary>
        /// Fetches FileName from the project into LocalPath. Returns the service's status: 0 on
        /// success, when the file has been written; otherwise LocalPath is left as it was.
        /// </summary>
        public static int DoFileDownload(string SessionId, int ProjectId, string FileName, string LocalPath, string Url)
        {
            string envelope = request("fileDownload",
                param("sessionId", "string", SessionId),
                param("projectId", "int", ProjectId.ToString()),
                param("fileName", "string", FileName),
                param("downloadFormat", "string", "binary"));
            List<byte[]> answer = send(Url, envelope, null);
            int result = status(answer[0]);
            if (result == 0 && answer.Count > 1)
                File.WriteAllBytes(LocalPath, answer[1]);
            return result;
        }

        private static string param(string name, string type, string value)
        {
            return "<" + name + " xsi:type=\"xsd:" + type + "\">" + SecurityElement.Escape(value ?? string.Empty) + "</" + name + ">";
        }

        private static string request(string operation, params string[] parameters)
        {
            return "<?xml version=\"1.0\" encoding=\"utf-8\"?>"
                + "<soap:Envelope xmlns:soap=\"http://schemas.xmlsoap.org/soap/envelope/\""
                + " xmlns:xsi=\"http://www.w3.org/2001/XMLSchema-instance\" xmlns:xsd=\"http://www.w3.org/2001/XMLSchema\">"
                + "<soap:Body soap:encodingStyle=\"http://schemas.xmlsoap.org/soap/encoding/\">"
                + "<q1:" + operation + " xmlns:q1=\"" + ApiNamespace + "\">" + string.Concat(parameters) + "</q1:" + operation + ">"
                + "</soap:Body></soap:Envelope>";
        }

        /// <summary>The status element of the answer's envelope. A SOAP fault throws.</summary>
        private static int status(byte[] envelope)
        {
            XmlDocument document = new XmlDocument();
            document.LoadXml(Encoding.UTF8.GetString(envelope));
            XmlNodeList fault = document.GetElementsByTagName("Fault", SoapEnvelopeType);
            if (fault.Count > 0)
                throw new WebException("The service answered with a fault: " + fault[0].InnerText);
            XmlNodeList found = document.GetElementsByTagName("status");
            if (found.Count == 0)
                throw new WebException("The service's answer has no status.");
            return int.Parse(found[0].InnerText.Trim());
        }

        /// <summary>
        /// Posts the envelope (and the attachment, if any) as one DIME message and returns the
        /// answer's records, the envelope first. A plain XML answer is one record.
        /// </summary>
        private static List<byte[]> send(string url, string envelope, byte[] attachment)
        {
            MemoryStream body = new MemoryStream();
            byte[] soap = Encoding.UTF8.GetBytes(envelope);
            writeRecord(body, true, attachment == null, TypeUri, "uuid:" + Guid.NewGuid(), SoapEnvelopeType, soap);
            if (attachment != null)
                writeRecord(body, false, true, TypeMedia, "uuid:" + Guid.NewGuid(), "application/octet-stream", attachment);

            HttpWebRequest web = (HttpWebRequest)WebRequest.Create(url);
            web.Method = "POST";
            web.ContentType = "application/dime";
            web.Headers.Add("SOAPAction", "\"\"");
            web.Timeout = 1200000;
            web.ReadWriteTimeout = 1200000;
            byte[] data = body.ToArray();
            web.ContentLength = data.Length;
            using (Stream stream = web.GetRequestStream())
            {
                stream.Write(data, 0, data.Length);
            }

            HttpWebResponse response;
            try
            {
                response = (HttpWebResponse)web.GetResponse();
            }
            catch (WebException e)
            {
                // A SOAP fault comes with status 500; its envelope is read like any answer.
                if (e.Response == null)
                    throw;
                response = (HttpWebResponse)e.Response;
            }
            using (response)
            using (Stream stream = response.GetResponseStream())
            {
                MemoryStream answer = new MemoryStream();
                stream.CopyTo(answer);
                if ((response.ContentType ?? string.Empty).StartsWith("application/dime", StringComparison.OrdinalIgnoreCase))
                    return readRecords(answer.ToArray());
                return new List<byte[]> { answer.ToArray() };
            }
        }

        private static void writeRecord(Stream output, bool first, bool last, int typeFormat, string id, string type, byte[] data)
        {
            byte[] idBytes = Encoding.ASCII.GetBytes(id);
            byte[] typeBytes = Encoding.ASCII.GetBytes(type);
            // VERSION 1 in the top five bits, then MB, ME and CF (no chunks are written).
            output.WriteByte((byte)((1 << 3) | (first ? 4 : 0) | (last ? 2 : 0)));
            output.WriteByte((byte)(typeFormat << 4));
            writeNumber(output, 0, 2);
            writeNumber(output, idBytes.Length, 2);
            writeNumber(output, typeBytes.Length, 2);
            writeNumber(output, data.Length, 4);
            writePadded(output, idBytes);
            writePadded(output, typeBytes);
            writePadded(output, data);
        }

        private static void writeNumber(Stream output, long value, int bytes)
        {
            for (int i = bytes - 1; i >= 0; i--)
                output.WriteByte((byte)(value >> (8 * i)));
        }

        private static void writePadded(Stream output, byte[] data)
        {
            output.Write(data, 0, data.Length);
            for (int i = data.Length; i % 4 != 0; i++)
                output.WriteByte(0);
        }

        /// <summary>The payloads of a DIME message; a chunked payload is joined.</summary>
        private static List<byte[]> readRecords(byte[] message)
        {
            List<byte[]> records = new List<byte[]>();
            MemoryStream chunks = null;
            int at = 0;
            while (at + 12 <= message.Length)
            {
                bool last = (message[at] & 2) != 0;
                bool chunked = (message[at] & 1) != 0;
                int optionsLength = (message[at + 2] << 8) | message[at + 3];
                int idLength = (message[at + 4] << 8) | message[at + 5];
                int typeLength = (message[at + 6] << 8) | message[at + 7];
                int dataLength = (message[at + 8] << 24) | (message[at + 9] << 16) | (message[at + 10] << 8) | message[at + 11];
                at += 12 + padded(optionsLength) + padded(idLength) + padded(typeLength);
                if (chunks == null)
                    chunks = new MemoryStream();
                chunks.Write(message, at, dataLength);
                at += padded(dataLength);
                if (!chunked)
                {
                    records.Add(chunks.ToArray());
                    chunks = null;
                }
                if (last)
                    break;
            }
            if (records.Count == 0)
                throw new WebException("The service's answer holds no DIME record.");
            return records;
        }

        private static int padded(int length)
        {
            return (length + 3) & ~3;
        }
    }
}
