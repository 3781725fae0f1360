using System;

namespace Pririno.MhtmlLib.Media.Resolvers
{
	/// <summary>
	/// Represents the start of a hyperlink and the length of the referenced hyperlink
    /// from an HTML source.
	/// </summary>
	public class LinkIdentification
	{
		// Value definitions
        private Uri m_url = null;
		/// <summary>
		/// A value of -1 means the offset or length was never set.
		/// </summary>
		private int m_startOffset = -1;
		private int m_length = -1;
		
        /// <summary>
        /// URL that is linked
        /// </summary>
        public Uri Url 
        { 
            get { return m_url; } 
            set 
            {
                // A link must always point somewhere, so null is rejected. A link that was never
                // assigned still returns null from the getter.
                if (value == null) throw new ArgumentNullException("value");

                m_url = value; 
            } 
        }

        /// <summary>
        /// Starting character location on source document
        /// </summary>
        public int StartOffset 
        { 
            get { return m_startOffset; }
            set { m_startOffset = value; }
        }

        /// <summary>
        /// Length the Uri matches in the source document
        /// </summary>
        public int Length 
        { 
            get { return m_length; }
            set { m_length = value; }
        }
	}
}
