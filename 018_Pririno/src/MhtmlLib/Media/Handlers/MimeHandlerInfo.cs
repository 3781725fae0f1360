/*
 * Pairs a content factory with a MIME pattern and the case-insensitive regex derived from it,
 * which ContentHandlerBase.CanHandleMime tests against a response's content type. A default struct
 * has a null regex, and CanHandleMime treats that as no match.
 */
using System;
using System.Text;
using System.Text.RegularExpressions;

using Pririno.Web.Mhtml.Exceptions;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// Summary description for MimeHandlerInfo.
	/// </summary>
	public struct MimeHandlerInfo
	{
		#region State Data
		private IContentFactory m_handler;
		private string m_pattern;
		private Regex m_regex;

		/// <summary>
		/// Accepts any string containing a '/' or a '*'; this is only a shape check, and the literal
		/// parts are escaped when the regex is built.
		/// </summary>
		private static Regex m_patternFormat = new Regex(@".*/.*|\*", RegexOptions.Compiled | RegexOptions.Singleline | RegexOptions.IgnoreCase);
		#endregion

		#region Constructors
		public MimeHandlerInfo(IContentFactory handler, string pattern)
		{
			m_handler = handler;
			m_pattern = pattern;

			m_regex = DeriveMimeExpression(pattern);
		}

		#endregion

		#region Helper Methods
		private static Regex DeriveMimeExpression(string mimePattern)
		{
			if(mimePattern == null || mimePattern == String.Empty)
				throw new ArgumentNullException("mimePattern");

			if(m_patternFormat.IsMatch(mimePattern) == false)
				throw new MimeFormatException(mimePattern);

			StringBuilder sb = new StringBuilder();

			if(mimePattern == "*")
				sb.Append(@".+/.+");
			else
			{
				// Only the first two tokens are used; text/html stays text/html after
				// Regex.Escape.
				string[] tokens = mimePattern.Split('/');

				if(tokens[0] == "*")
					sb.Append(@".+");
				else
					sb.Append(Regex.Escape(tokens[0]));

				sb.Append(@"/");

				if(tokens[1] == "*")
					sb.Append(@".+");
				else
					sb.Append(Regex.Escape(tokens[1]));
			}

			return new Regex(sb.ToString(), RegexOptions.Compiled | RegexOptions.Singleline | RegexOptions.IgnoreCase);
		}
		#endregion

		#region Data Access
		public Regex ExpressionPattern
		{
			get
			{
				return m_regex;
			}
		}

		public IContentFactory Handler
		{
			get
			{
				return m_handler;
			}
		}

		public string Pattern
		{
			get
			{
				return m_pattern;
			}
		}
		#endregion
	}
}
