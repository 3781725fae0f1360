using System;
using System.Text;
using System.IO;

using Welvoro.Comm;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils {

    public class MailEncoder {

        public static string GetBase64String(string filePath) {
            // Set this string to empty
            string base64String = "";
            // Measure if the file exists
            if (File.Exists(filePath)) {
                // Open a stream to the file for reading
                FileStream fs = File.Open(filePath, FileMode.Open, FileAccess.Read, FileShare.Read);
                // Create a byte array to represent the file data
                byte[] data = new byte[fs.Length];
                // Varible to keep track of how much ended up being put into the byte array
                int iBytesRead = fs.Read(data, 0, data.Length);
                // Convert the byte array to a string
                base64String = Convert.ToBase64String(data, 0, iBytesRead);
                // Close the stream since we're done with it
                fs.Close();
                // Set up a string builder to hold the Base64 string
                StringBuilder sb = new StringBuilder();
                int segmentLength = 76;
                int i = 0;

                // We need to break each line up into a 76 character string
                // This should hopefully make it compatible with the RFC2822 spec
                while (i < base64String.Length) {
                    // Check to see if the length of the rest of the string is less than 76 chars
                    if (base64String.Length - (i + segmentLength) < 0) {
                        segmentLength = base64String.Length - i;
                    }
                    sb.Append(base64String.Substring(i, segmentLength));
                    sb.Append("\r\n");
                    i += segmentLength;
                }

                return sb.ToString();
            }

            // The file apparently doesn't exist, so just return null
            return null;
        }

        public static string ConvertToQP(string s, string charset) {
            if (s == null) { return null; }

            if (charset == null) { charset = "ISO-8859-1"; }

            char[] charsToEncode = System.Environment.NewLine.ToCharArray();
            char[] postSoftLineBreak = s.ToCharArray();
            StringBuilder sb = new StringBuilder();
            StringBuilder sbLine = new StringBuilder();
            bool softLineBreak = false;

            Encoding _encoding = Encoding.GetEncoding(charset);

            for (int counter = 0; counter < s.Length; counter++) {
                char c = postSoftLineBreak[counter];
                if (c == charsToEncode[0] && counter <= (s.Length - charsToEncode.Length)) {
                    if (s.Substring(counter, charsToEncode.Length) == Environment.NewLine) {
                        if (sbLine.Length > 0) {
                            if (postSoftLineBreak[counter - 1] == ' ') {
                                sbLine.Remove(sbLine.Length - 1, 1);
                                sbLine.Append("=20");
                            }
                            else if (postSoftLineBreak[counter - 1] == '\t') {
                                sbLine.Remove(sbLine.Length - 1, 1);
                                sbLine.Append("=09");
                            }
                        }
                        softLineBreak = true;
                        counter += charsToEncode.Length - 1;
                    }
                    else { sbLine.Append("=0" + (Convert.ToString((byte)c, 16)).ToUpper()); }
                }
                else if (((c > 126) || (c < 32)) && c != 9 || c == 61)
                // If this character is not in the range 32 - 126 or it equals '=', then
                // figure out how to break it up into bytes and encode 
                // them into Quoted Printable string format.
                // TAB   ASCII Character 9    is ok to be encoded as a TAB
                {
                    byte[] ba = new byte[10];
                    int numbytes = _encoding.GetBytes(c.ToString() ?? "", 0, 1, ba, 0);
                    for (int i = 0; i < numbytes; i++) {
                        // Check boundaries of numbytes
                        if (ba[i] < 0x10) // 16 in hex, under it, then there's only one character now two
                        {
                            sbLine.Append("=0" + (Convert.ToString(ba[i], 16)).ToUpper());
                        }
                        else {
                            sbLine.Append("=" + (Convert.ToString(ba[i], 16)).ToUpper());
                        }
                    }
                }
                else { sbLine.Append(c); } // Otherwise, just append the character to the string

                // Check to see if we need to do a soft line break before continuing
                if (sbLine.Length >= 76) {
                    string s1 = sbLine.ToString();
                    int lastEquals = s1.LastIndexOf("=");
                    // Make sure we don't break in the middle of an encoded character
                    if (lastEquals < 70) { lastEquals = 74; }
                    // Append the string encoded up to now
                    sb.Append(s1.Substring(0, lastEquals) + "=\r\n");
                    // Reset our string builder and append the rest of the string
                    sbLine = new StringBuilder(s1.Substring(lastEquals));
                }
                if (softLineBreak) {
                    // \n was hit so clear out the Stringbuilder, line restarted
                    sb.Append(sbLine.ToString() + "\r\n");
                    sbLine = new StringBuilder();
                    softLineBreak = false;
                }
            }
            // Append the last line to the string
            sb.Append(sbLine.ToString());
            return sb.ToString();
        }
    }
}
