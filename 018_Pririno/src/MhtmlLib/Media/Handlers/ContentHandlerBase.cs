using System;
using System.Net;
using System.Runtime.CompilerServices;
using System.Text.RegularExpressions;

using Pririno.MhtmlLib.Media.Artifacts;
using Pririno.MhtmlLib.Collections;

namespace Pririno.MhtmlLib.Media.Handlers
{
	/// <summary>
	/// Summary description for ContentHandlerBase.
	/// </summary>
	public abstract class ContentHandlerBase : IContentFactory
	{	
		#region Class Data
		/// <summary>
		/// Handlers are shared by every instance and every thread through this static collection;
		/// registration affects all callers of GetArtifact.
		/// </summary>
		private static MimeHandlerCollection m_handlers = new MimeHandlerCollection();
		protected static Regex MimeExpression = null;
		private ContentHarvestedEventHandler m_contentHarvestedHandler = null;
		/// <summary>
		/// Subscription changes lock on the instance so concurrent add and remove calls do not lose
		/// a delegate.
		/// </summary>
		public event ContentHarvestedEventHandler ContentHarvested
		{
			[MethodImpl(MethodImplOptions.Synchronized)]
			add
			{
				m_contentHarvestedHandler  +=  value;
			}
			[MethodImpl(MethodImplOptions.Synchronized)]
			remove
			{
				m_contentHarvestedHandler  -=  value;
			}
		}
		#endregion

		#region Class Methods
		public abstract ArtifactBase CreateArtifact(HttpWebResponse data);

		/// <summary>
		/// Raises ContentHarvested with this handler as sender; does nothing when no one has
		/// subscribed.
		/// </summary>
		protected void OnContentHarvested(ContentHarvestedEventArgs ea)
		{
			if(m_contentHarvestedHandler != null)
			{
				m_contentHarvestedHandler(this, ea);
			}
		}

		/// <summary>
		/// Registers a IContentFactory for the specified MIME type pattern.
		/// </summary>
		public static void Register(IContentFactory handler, string mimePattern)
		{
			if(handler == null)
				throw new ArgumentNullException("handler");
			if(mimePattern == null || mimePattern.Trim() == String.Empty)
				throw new ArgumentNullException("mimePattern");

			m_handlers.Add(handler, mimePattern);
		}

		/// <summary>
		/// Registers an IContentFactory for the specified MIME type pattern.
		/// </summary>
		public static void Register(MimeHandlerInfo handlerInfo)
		{
			m_handlers.Add(handlerInfo);
		}

		/// <summary>
		/// Unregisters a IContentFactory associated with the specified MIME type pattern.
		/// </summary>
		public static void Unregister(string mimePattern)
		{
			if(mimePattern == null || mimePattern.Trim() == String.Empty)
				throw new ArgumentNullException("mimePattern");

			m_handlers.Remove(mimePattern);
		}

		/// <summary>
		/// Retrieves an Artifact representing the WebResponse's data.
		/// </summary>
		/// <param name="webResponse">WebResponse containing data to be converted to an Artifact.</param>
		/// <returns>An Artifact representing the WebResponse's data or null if no IContentFactory could be found for the specified MIME type.</returns>
		public static ArtifactBase GetArtifact(HttpWebResponse webResponse)
		{
			if(webResponse == null)
				throw new ArgumentNullException("webResponse");

			MimeHandlerCollection handlers = RegisteredHandlers;

			foreach(string key in handlers)
			{
				MimeHandlerInfo mhi = handlers[key];

				if(CanHandleMime(webResponse.ContentType, mhi.ExpressionPattern))
				{
					// The chosen handler's result is returned as is, even if it is null; later
					// handlers are not tried.
					return mhi.Handler.CreateArtifact(webResponse);
				}
			}

			return null;			
		}
		#endregion

		#region Class Properties
		/// <summary>
		/// Gets the MimeHandlerCollection containing the available IContentFactories.
		/// </summary>
		public static MimeHandlerCollection RegisteredHandlers
		{
			get
			{
				return m_handlers;
			}
		}

		/// <summary>
		/// The first argument is the text being tested, not a pattern. A null expression never
		/// matches, so such an entry is skipped rather than failing.
		/// </summary>
		public static bool CanHandleMime(string mimePattern, Regex expression)
		{
			bool isMatch = false;
			
			if(expression != null)
				isMatch = expression.IsMatch(mimePattern);

			return isMatch;
		}
		#endregion
	}
}
