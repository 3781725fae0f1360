using System;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils {
    // Methods to help with decoding MIME (Multipurpose Internet Mail Extensions)
    
    public class MailDecoder {
        public static byte[] ConvertFromBase64String(string base64String) {
            // Before attempting to decode a Base64 string, first remove all the new line characters
            base64String = base64String.Trim(new char[] { '\r', '\n' });
            base64String = base64String.Replace("\r\n", "");
            // Return the decoded bytes
            return Convert.FromBase64String(base64String);
        }
    }
}
