/*
 * Load failure exception that carries both the primary exception, as InnerException, and a later
 * nested one. ToString prints both in marked sections, and the nested exception round-trips
 * through serialization under the key "NestedException".
 */
using System;
using System.Security;
using System.Runtime.Serialization;

namespace b
{
  [Serializable]
  internal class ModuleLoadExceptionHandlerException : ModuleLoadException
  {
    /// <summary>
    /// Template whose placeholders are, in order: the exception type, Message, the InnerException
    /// text and the NestedException text.
    /// </summary>
    private const string formatString = "\n{0}: {1}\n--- Start of primary exception ---\n{2}\n--- End of primary exception ---\n\n--- Start of nested exception ---\n{3}\n--- End of nested exception ---\n";
    private Exception nestedException;

    protected ModuleLoadExceptionHandlerException(
      SerializationInfo info,
      StreamingContext context)
      : base(info, context)
    {
      // The key must match the one written by GetObjectData, or deserialization fails to find the
      // value.
      this.NestedException = (Exception) info.GetValue("NestedException", typeof (Exception));
    }

    public ModuleLoadExceptionHandlerException(
      string message,
      Exception innerException,
      Exception nestedException)
      : base(message, innerException)
    {
      this.NestedException = nestedException;
    }

    public Exception NestedException
    {
      get
      {
        return this.nestedException;
      }
      set
      {
        this.nestedException = value;
      }
    }

    public override string ToString()
    {
      // A null inner or nested exception is printed as an empty section rather than failing. A
      // null Message is printed as empty text too.
      string inner = this.InnerException != null ? this.InnerException.ToString() : string.Empty;
      string str = this.NestedException != null ? this.NestedException.ToString() : string.Empty;
      return string.Format("\n{0}: {1}\n--- Start of primary exception ---\n{2}\n--- End of primary exception ---\n\n--- Start of nested exception ---\n{3}\n--- End of nested exception ---\n", (object) this.GetType(), this.Message != null ? (object) this.Message : (object) string.Empty, inner != null ? (object) inner : (object) string.Empty, str != null ? (object) str : (object) string.Empty);
    }

    [SecurityCritical]
    public override void GetObjectData(SerializationInfo info, StreamingContext context)
    {
      base.GetObjectData(info, context);
      Exception nestedException = this.NestedException;
      // Stored with declared type Exception so the constructor above can read it back with the
      // same type.
      info.AddValue("NestedException", (object) nestedException, typeof (Exception));
    }
  }
}
