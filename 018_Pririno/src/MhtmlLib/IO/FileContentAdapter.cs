/*
 * Reads and writes an MhtmlDocument as an MHTML file at a local path. LoadMhtml reads the message
 * headers, splits the body on the boundary and turns each part into an artifact whose kind follows
 * its media type; the first HTML part becomes the base page. SaveMhtml writes the message headers,
 * then the base page and every other artifact as base64 parts, and closes with the final boundary.
 * The Date header is written and parsed with the same format string, so a saved capture date can
 * be read back. GetBaseTitle supplies the Subject header.
 */
using System;
using System.IO;
using System.Reflection;
using System.Text;
using System.Text.RegularExpressions;
using System.Collections.Specialized;
using System.Net.Mime;

using Pririno.Web.Mhtml;
using Pririno.MhtmlLib.Media;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.IO
{
  /// <summary>
  /// Summary description for FileContentAdapter.
  /// </summary>
  public class FileContentAdapter : IContentWriter, IContentReader
  {
    public FileContentAdapter(String localPath)
    {
      m_fpath = localPath;
    }

    public String FilePath
    {
      get
      {
        return m_fpath;
      }
    }

    #region IContentReader Members

    public void LoadMhtml(MhtmlDocument mht)
    {
      if (mht == null)
        throw new ArgumentNullException("mht");

      // The existence check comes before Clear, so a missing file throws without touching the
      // document's current content.
      if (!File.Exists(FilePath))
        throw new System.IO.FileNotFoundException();

      // Clearing first keeps parts from being appended to earlier content, and resetting BaseHtml
      // lets the first HTML part of this file become the base page.
      mht.Clear();
      mht.BaseHtml = null;
      StreamReader reader = new StreamReader(FilePath, Encoding.UTF8);
      try
      {
        // a)Read the message header and the boundary of its parts
        NameValueCollection headers = ReadHeaders(reader);
        // Part delimiter lines are the Content-Type boundary parameter prefixed with "--"; the
        // closing delimiter additionally ends with "--".
        string boundary = "--" + new ContentType(headers["Content-Type"]).Boundary;
        DateTime captureDate;
        // CaptureDate is only set when the Date header matches the format SaveMhtml writes;
        // otherwise it keeps its previous value.
        if (DateTime.TryParseExact(headers["Date"], "ddd, MMMM dd, yyyy HH:mm:ss zz", null,
          System.Globalization.DateTimeStyles.None, out captureDate))
          mht.CaptureDate = captureDate;

        // b)Read each part into an artifact; the first HTML part is the base page
        string line;
        while ((line = reader.ReadLine()) != null && line != boundary) ;
        // After the skip loop, line is the first delimiter or null. Each pass leaves line at the
        // next delimiter, which continues the loop, or at the closing delimiter or end of input,
        // which stops it.
        while (line == boundary)
        {
          NameValueCollection partHeaders = ReadHeaders(reader);
          StringBuilder body = new StringBuilder();
          while ((line = reader.ReadLine()) != null && line != boundary && line != boundary + "--")
            body.Append(line).Append("\r\n");

          string text = body.ToString();
          // Base64 text is decoded whole, since Convert.FromBase64String ignores the line breaks.
          // Other bodies drop the final CRLF added after the last line: lines "a" and "b" give
          // "a\r\nb\r\n", stored as "a\r\nb".
          byte[] data = (partHeaders["Content-Transfer-Encoding"] == "base64") ? Convert.FromBase64String(text)
            : Encoding.UTF8.GetBytes(text.Length >= 2 ? text.Substring(0, text.Length - 2) : text);
          ArtifactBase artifact = CreateArtifact(new ContentType(partHeaders["Content-Type"]), new MemoryStream(data));
          // Every part needs a Content-Location header; the Uri constructor throws if it is
          // missing.
          artifact.Location = new Uri(partHeaders["Content-Location"]);
          artifact.Owner = mht;
          mht.Artifacts.Add(artifact);

          // Only the first HtmlArtifact becomes the base page, and its location becomes the
          // document's BaseUrl.
          if (mht.BaseHtml == null && artifact is HtmlArtifact)
          {
            mht.BaseHtml = (HtmlArtifact)artifact;
            mht.BaseUrl = artifact.Location;
          }
        }
      }
      finally
      {
        // The reader is closed whether parsing succeeds or throws.
        reader.Close();
      }
    }

    /// <summary>
    /// Reads header lines up to the empty line that ends them, joining folded lines.
    /// </summary>
    private NameValueCollection ReadHeaders(TextReader reader)
    {
      NameValueCollection headers = new NameValueCollection();
      string name = null;
      string line;

      // Headers end at the first empty line or at the end of input.
      while ((line = reader.ReadLine()) != null && line.Length != 0)
      {
        // Once a header has been read, a line starting with a space or tab continues it and is
        // appended after a single space.
        if ((line[0] == ' ' || line[0] == '\t') && name != null)
          headers[name] += " " + line.Trim();
        else if (line.IndexOf(':') > 0)
        {
          // The name is the text before the first colon. A repeated name replaces the earlier
          // value, and lines with no colon, or a colon at position 0, are ignored.
          name = line.Substring(0, line.IndexOf(':')).Trim();
          headers[name] = line.Substring(line.IndexOf(':') + 1).Trim();
        }
      }

      return headers;
    }

    /// <summary>
    /// Creates the artifact kind that the media type of a part calls for.
    /// </summary>
    private ArtifactBase CreateArtifact(ContentType contentType, Stream data)
    {
      // Lowercasing makes the comparisons case-insensitive. HTML and CSS are checked before the
      // "text/" prefix so they get their specific artifact types.
      string mediaType = contentType.MediaType.ToLower();
      ArtifactBase artifact;

      if (mediaType == ContentTypes.Html)
        artifact = new HtmlArtifact(data);
      else if (mediaType == ContentTypes.Css)
        artifact = new StylesheetArtifact(data);
      else if (mediaType.StartsWith("text/"))
        artifact = new TextArtifact(data);
      else if (mediaType.StartsWith("image/"))
        artifact = new ImageArtifact(data);
      else
        artifact = new BinaryArtifact(data);

      artifact.ContentType = mediaType;
      // A charset is applied only to text artifacts; Encoding.GetEncoding throws for a name it
      // does not know.
      if (artifact is TextArtifact && contentType.CharSet != null)
        ((TextArtifact)artifact).Encoding = Encoding.GetEncoding(contentType.CharSet);

      return artifact;
    }

    #endregion

    #region IContentWriter Members

    public void SaveMhtml(MhtmlDocument mht)
    {
      if (mht == null)
        throw new ArgumentNullException("mht");

      // create the writer
      MhtmlTextWriter writer = new MhtmlTextWriter(new FileStream(this.FilePath, FileMode.Create, FileAccess.Write));

      // a)Write the MHTML header
      string mhtmlVersion = Assembly.GetExecutingAssembly().GetName().Version.ToString();
      // The version string comes from the executing assembly's version.
      writer.WriteMessageHeader("From", "<Saved by the Pririno.Mhtml " + mhtmlVersion + "Library>");
      
      // The Subject header is written only when the base page has a title.
      string titleHeader = GetBaseTitle(mht);
      if (titleHeader != null)
        writer.WriteMessageHeader("Subject", titleHeader);
      
      // The format gives a full month name and a 24-hour clock.
      string dateHeader = mht.CaptureDate.ToString("ddd, MMMM dd, yyyy HH:mm:ss zz");
      writer.WriteMessageHeader("Date", dateHeader);

      // b)Write the MIME header
      writer.WriteMessageHeader("MIME-Version", "1.0");
      writer.WriteMessageHeader("Content-Type", "multipart/related", new HeaderParameter("type", "text/html"));
      writer.WriteStartBody();
      writer.WriteLine("This is a multi-part message in MIME format.", System.Text.Encoding.UTF8);

      // c)Write each artifact as one part, the base page first
      WriteArtifact(writer, mht.BaseHtml);
      // The base page was already written first, so the loop skips it by reference to avoid
      // writing it twice.
      for (int i = 0; i < mht.Artifacts.Count; i++)
        if (mht.Artifacts[i] != mht.BaseHtml)
          WriteArtifact(writer, mht.Artifacts[i]);
      // Closes the multipart body with the boundary the writer is using, followed by "--".
      writer.WriteLine("--" + writer.CurrentBoundary + "--", Encoding.ASCII);
            
      // close the stream      
      writer.Close();      
    }

    /// <summary>
    /// Writes the artifact's headers and its bytes in base64.
    /// </summary>
    private void WriteArtifact(MhtmlTextWriter writer, ArtifactBase artifact)
    {
      // Copies the whole artifact stream into memory so it can be base64-encoded in one call.
      MemoryStream data = new MemoryStream();
      Utilities.CopyStream(artifact.BaseStream, data);

      writer.WriteContentStart();
      writer.WriteHeader("Content-Type", artifact.ContentType);
      // The charset parameter is written only for text artifacts whose Encoding is set.
      if (artifact is TextArtifact && ((TextArtifact)artifact).CharacterSet != null)
        writer.WriteHeaderParameter("charset", ((TextArtifact)artifact).CharacterSet);
      writer.WriteHeader("Content-Transfer-Encoding", "base64");
      writer.WriteHeader("Content-Location", artifact.Location.ToString());
      writer.WriteStartBody();
      // InsertLineBreaks splits the base64 output into 76-character lines, which LoadMhtml rejoins
      // and decodes.
      writer.WriteLine(Convert.ToBase64String(data.ToArray(), Base64FormattingOptions.InsertLineBreaks), Encoding.ASCII);
      writer.WriteContentEnd();
    }

    /// <summary>
    /// Extracts the contents of the HTML title tag
    /// </summary>
    /// <param name="mht"></param>
    /// <returns></returns>
    public String GetBaseTitle(MhtmlDocument mht){
      // The match is case-sensitive and only finds lowercase title tags; '.' does not match a
      // newline, so a title that spans lines gives null.
      string htmlSource = mht.GetBaseHtml().ToString();
      string title = null;

      // search the html for the title tag
      Regex titlePattern = new Regex(@"<title>(?<title>.*?)</title>");
      Match m = titlePattern.Match(htmlSource);

      if (m.Success)
        title = m.Groups["title"].Value;

      return title;
    }

    #endregion

    private String m_fpath;
  }
}
