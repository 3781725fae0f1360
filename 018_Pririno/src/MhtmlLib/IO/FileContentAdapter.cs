using System;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;

using Pririno.Web.Mhtml;

namespace Pririno.MhtmlLib.IO
{
  /// <summary>
  /// Summary description for FileContentAdapter.
  /// </summary>
  public class FileContentAdapter : IContentWriter, IContentReader
  {
    /// <summary>
    /// The path is only stored here; nothing is checked until a load or save touches the file.
    /// </summary>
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

      // Only the file's existence is checked; nothing is read into the document.
      if (!File.Exists(FilePath))
        throw new System.IO.FileNotFoundException();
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
      // The version string comes straight from this assembly, so the header changes with every
      // assembly version bump.
      writer.WriteMessageHeader("From", "<Saved by the Pririno.Mhtml " + mhtmlVersion + "Library>");
      
      // A page without a title tag yields null, and the Subject header is then left out entirely.
      string titleHeader = GetBaseTitle(mht);
      if (titleHeader != null)
        writer.WriteMessageHeader("Subject", titleHeader);
      
      // The format gives a full month name and a 12-hour clock with no AM/PM marker, so morning
      // and evening times print the same.
      string dateHeader = mht.CaptureDate.ToString("ddd, MMMM dd, yyyy hh:mm:ss zz");
      writer.WriteMessageHeader("Date", dateHeader);

      // b)Write the MIME header
      writer.WriteMessageHeader("MIME-Version", "1.0");
      // The type parameter marks HTML as the root part of the multipart/related body.
      writer.WriteMessageHeader("Content-Type", "multipart/related", new HeaderParameter("type", "text/html"));
      writer.WriteLine("This is a multi-part message in MIME format.", System.Text.Encoding.UTF8);
            
      // close the stream      
      writer.Close();      
    }

    /// <summary>
    /// Extracts the contents of the HTML title tag
    /// </summary>
    /// <param name="mht"></param>
    /// <returns></returns>
    public String GetBaseTitle(MhtmlDocument mht){
      // The whole base HTML is turned into one string, so large pages are held in memory twice
      // while searching.
      string htmlSource = mht.GetBaseHtml().ToString();
      string title = null;

      // search the html for the title tag
      Regex titlePattern = new Regex(@"<title>(?<title>.*?)</title>");
      Match m = titlePattern.Match(htmlSource);

      // The pattern is case-sensitive and "." stops at line breaks, so an upper-case or multi-line
      // title gives null.
      if (m.Success)
        title = m.Groups["title"].Value;

      return title;
    }

    #endregion

    private String m_fpath;
  }
}
