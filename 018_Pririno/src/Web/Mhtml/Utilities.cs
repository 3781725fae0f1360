using System;
using System.IO;
using System.Resources;
using System.Reflection;
using System.Collections;
using System.Text.RegularExpressions;
using System.Diagnostics;

using Pririno.MhtmlLib.Media.Resolvers;

namespace Pririno.Web.Mhtml
{
    /// <remarks>
    /// Utilities and helper components.
    /// </remarks>
    public class Utilities
    {
        /// <summary>
        /// Adds all of the LinkIdentification objects in the provided array into the
        /// provided queue.
        /// </summary>
        /// <param name="q">Queue to populate.</param>
        /// <param name="links">Links that should be added to the queue.</param>

        public static void AddRangeToQueue(Queue q, LinkIdentification[] links)
        {
            foreach (LinkIdentification uid in links)
                q.Enqueue(uid);
        }

        /// <summary>
        /// Searches inside content using a provided pattern.
        /// </summary>
        /// <param name="re">Pattern to use in the search.</param>
        /// <param name="content">Content to search</param>
        /// <param name="baseUrl">The protocol, host, and path information.</param>
        /// <returns></returns>
        public static ICollection SearchContent(Regex re, String content, Uri baseUrl)
        {
            //  Used to contain a list of all uniquely identified links
            ArrayList collectedLinks = new ArrayList();
            
            //  Locate all matches that conform to the given pattern
            MatchCollection mc = re.Matches(content);
            foreach (Match m in mc)
            {
                LinkIdentification target = new LinkIdentification();

                try
                {
                    //  Most 'xref' capture groups are relative to the original host
                    //  and must be resolved thusly.
                    target.Url = new Uri(baseUrl, m.Groups["xref"].Value);
                    target.StartOffset = m.Index;
                    target.Length = m.Length;
                }

                    //  The link could not be parsed into a URL, so it is
                    //  traced and skipped.
                catch (UriFormatException)
                {
                    Trace.WriteLine("... Unable to parse '" + m.Value + "'.");
                    continue;
                }

                collectedLinks.Add(target);
            }

            return collectedLinks;
        }

        /// <summary>
        /// Copies content from a source content stream into the target stream.
        /// Stream positions are reset before copying.  This method is intended to be used
        /// on memory streams that have already been populated.
        /// </summary>
        /// <param name="sourceStream">Content to copy</param>
        /// <param name="destStream">Content target</param>
        public static void CopyStream(Stream sourceStream, Stream destStream)
        {
            int currentByte;

            if (sourceStream.CanSeek)
                sourceStream.Seek(0, SeekOrigin.Begin);
            
            while ( (currentByte = sourceStream.ReadByte()) != -1)
                destStream.WriteByte((byte)currentByte);
        }

        /// <summary>
        /// Returns a resolution pattern from the embedded resource.
        /// </summary>
        /// <param name="patternName">Pattern to retrieve from resource.</param>
        /// <returns></returns>
        public static String GetResolutionPattern(String patternName)
        {
            ResourceManager rm = new ResourceManager("Pririno.MhtmlLib.LinkMatchPatterns",Assembly.GetExecutingAssembly());
            return rm.GetString(patternName);
        }
    }
}
