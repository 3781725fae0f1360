/*
 * Exception that keeps the clashing MIME pattern in MimePattern, apart from the message text,
 * whether the caller supplies a message or takes the default one.
 */
using System;

namespace Pririno.Web.Mhtml.Exceptions
{
	/// <summary>
	/// Raised when a handler is already registered for a pattern.
	/// </summary>
	public class DuplicateHandlerRegistrationException : Exception
	{
        private const string DefaultMessage = "Unable to add the pattern '{0}'.  A handler is already registered for that pattern.";
        private string m_mimePattern;

        public DuplicateHandlerRegistrationException(string message, string mimePattern) 
            : base(message)
        {
            m_mimePattern = mimePattern;
        }

        /// <summary>
        /// Fills {0} with the pattern, so "text/css" yields "Unable to add the pattern 'text/css'.
        /// A handler is already registered for that pattern."
        /// </summary>
        public DuplicateHandlerRegistrationException(string mimePattern) : this(
            string.Format(DefaultMessage, mimePattern), mimePattern)
        {
        }

        public string MimePattern
        {
            get { return m_mimePattern; }
        }
	}
}
