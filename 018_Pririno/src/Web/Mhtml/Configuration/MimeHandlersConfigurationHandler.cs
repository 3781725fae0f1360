using System;
using System.Configuration;
using System.Xml;
using Pririno.MhtmlLib.Media.Handlers;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.Web.Mhtml.Configuration
{
  /// <summary>
  /// Summary description for MimeHandlersConfigurationHandler.
  /// </summary>
  public class MimeHandlersConfigurationHandler : IConfigurationSectionHandler
  {
    public object Create(object parent, object input, XmlNode node)
    {
      if (node == null)
        throw new ArgumentNullException("node");

      System.Collections.ArrayList mimeAssociations = new System.Collections.ArrayList();

      // search the children plugins
      foreach(XmlElement mimeElement in node.SelectNodes("add")){
        // A missing attribute fails the whole section, not just that entry.
        if (mimeElement.Attributes["mimePattern"] == null)
          throw new ConfigurationException(
            "Required 'mimePattern' attribute missing from configuration section.", node);

        if (mimeElement.Attributes["type"] == null)
          throw new ConfigurationException(
            "Required 'type' attribute missing from configuration section.", node);

        // get the attributes
        string mimePattern = mimeElement.Attributes["mimePattern"].Value.Trim();
        // Type.GetType returns null for a type it cannot resolve, and the entry is then skipped
        // without an error.
        Type handlerType = System.Type.GetType(mimeElement.Attributes["type"].Value.Trim());

        // if the type is valid, create an instance
        if (handlerType != null){
          // iterate over each mime-type association
          foreach(string mimeType in ExtractMimeAssociations(mimePattern)){
            // create the instance
            IContentFactory handlerInstance = 
              (IContentFactory)Activator.CreateInstance(handlerType);

            // add it to the collection
            mimeAssociations.Add(new MimeHandlerInfo(handlerInstance, mimeType));
          }
        }
      }

      // An ArrayList of MimeHandlerInfo is returned, not a MimeHandlerCollection, so duplicates
      // are not rejected here.
      return mimeAssociations;
    }

    /// <summary>
    ///	Mime-Types will come in the comma separated form ie: image/gif,image/png or
    ///	application/octet-stream;MsWordDDoc;word.document.8;application/msword. This
    /// allows us to search for content or application mime registrations in the
    /// web.config (amongst other things)
    /// </summary>
    private string[] ExtractMimeAssociations(string mimePattern){
      if (mimePattern == null || mimePattern.Trim() == string.Empty)
        throw new ArgumentNullException("mimePattern");

      // split by comma and semi-colon
      return mimePattern.Split(',',';');
    }
  }
}
