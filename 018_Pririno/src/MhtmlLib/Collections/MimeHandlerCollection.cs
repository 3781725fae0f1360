using System;
using System.Collections.Specialized;

using Pririno.MhtmlLib.Media.Handlers;

namespace Pririno.MhtmlLib.Collections
{
  public class MimeHandlerCollection : NameObjectCollectionBase
  {
    /// <summary>
    /// Each call wraps the handler under a single pattern; Add(MimeHandlerInfo) then rejects
    /// duplicates.
    /// </summary>
    public void Add(IContentFactory handler, string mimePattern){
      if(handler == null)
        throw new ArgumentNullException("handler");

      if (mimePattern == null)
        throw new ArgumentNullException("mimePattern");

      MimeHandlerInfo mhi = new MimeHandlerInfo(handler, mimePattern);
      this.Add(mhi);
    }

    /// <summary>
    /// Adds the name and value to the collection
    /// </summary>
    /// <param name="handlerInfo"></param>
    public void Add(MimeHandlerInfo handlerInfo){
      string name = handlerInfo.Pattern;

      // ther must not be a duplicate for custom handler additions
      int i = Array.IndexOf(base.BaseGetAllKeys(), handlerInfo.Pattern);
      // Registering the same pattern twice throws instead of replacing the handler; use the
      // indexer setter to replace one.
      if (i != -1)
        throw new Pririno.Web.Mhtml.Exceptions.DuplicateHandlerRegistrationException(
          handlerInfo.Pattern);

      // do the add
      base.BaseAdd(handlerInfo.Pattern, handlerInfo);      
    }

    /// <summary>
    /// Access to the requested item through the subscript operator
    /// </summary>
    public MimeHandlerInfo this[string mimePattern]{
      get {
        Object info = BaseGet(mimePattern);
        // An unknown pattern throws rather than returning null.
        if (info == null)
          throw new ArgumentOutOfRangeException("mimePattern", mimePattern);
        else
          return (MimeHandlerInfo)info;
      }
      set {
        // BaseSet adds a new entry when the pattern is absent, so the setter skips the duplicate
        // check.
        BaseSet(mimePattern, value);
      }
    }

    /// <summary>
    /// Gets the MimeHandlerInfo at the indexed location
    /// </summary>
    public MimeHandlerInfo this[int index]{
      get      
      {
        return (MimeHandlerInfo)BaseGet(index);
      }
      set      
      {
        BaseSet(index, value);
      }
    }
    
    /// <summary>
    /// Removes the handler registered for the mime pattern from the collection
    /// </summary>
    /// <param name="mimePattern"></param>
    public void Remove(string mimePattern){
      if(mimePattern == null)
        throw new ArgumentNullException("mimePattern");

      // Removing a pattern that is not registered does nothing.
      BaseRemove(mimePattern);
    }

    /// <summary>
    /// Remove the item explicitly at the indexed location
    ///	</summary>
    /// <param name="index"></param>
    public void RemoveAt(int index)
    {
      BaseRemoveAt(index);
    }

    public void Clear(){
      this.BaseClear();
    }
  }
}
