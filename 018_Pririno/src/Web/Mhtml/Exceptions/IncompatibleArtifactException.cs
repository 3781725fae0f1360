using System;

namespace Pririno.Web.Mhtml.Exceptions
{
    public class IncompatibleArtifactException : Exception
    {
        /// <summary>
        /// Creates and initializes a new exception.
        /// </summary>
        public IncompatibleArtifactException()
        {
        }
    }
}
