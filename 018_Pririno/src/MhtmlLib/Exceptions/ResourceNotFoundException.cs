/*
 * Exception that carries the Uri of a resource that was not found, with a message and an optional
 * inner exception; Url may be null.
 */
using System;

namespace Pririno.MhtmlLib.Exceptions
{
  /// <summary>
  /// Summary description for ResourceNotFoundException.
  /// </summary>
  public class ResourceNotFoundException : Exception
  {
    public ResourceNotFoundException(string message, Uri url) : base(message)
    {
      m_url = url;
    }

    public ResourceNotFoundException(string message, Uri url, Exception e) : base(message, e)
    {
      m_url = url;
    }

    public Uri Url
    {
      get{
        return m_url;
      }
    }

    private Uri m_url = null;
  }
}
