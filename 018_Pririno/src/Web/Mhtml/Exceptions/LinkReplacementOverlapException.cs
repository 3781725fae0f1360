using System;

namespace Pririno.Web.Mhtml.Exceptions
{
    public class LinkReplacementOverlapException : Exception
    {
        /// <summary>
        /// Creates and initializes a new exception.
        /// </summary>
        public LinkReplacementOverlapException()
        {
        }
    }
}
