using System;
using System.Collections;
using System.Configuration;

using Pririno.MhtmlLib;
using Pririno.MhtmlLib.Media.Handlers;
using Pririno.MhtmlLib.Media.Resolvers;

namespace Pririno.Web.Mhtml
{
	/// <summary>
	/// Summary description for ConfigManager.
	/// </summary>
	public sealed class ConfigManager
	{
		private ConfigManager()
		{
		}

		public static MimeHandlerInfo[] GetMimeHandlers()
		{
			// A missing section yields an empty array rather than null.
			ArrayList al = (ArrayList)ConfigurationSettings.GetConfig("pririno.web.mhtml/mimeHandlers");

			if(al != null)
			{
				MimeHandlerInfo[] infos = new MimeHandlerInfo[al.Count];
				al.CopyTo(infos, 0);
				return infos;
			}
			else
			{
				return new MimeHandlerInfo[0];
			}
		}

		/// <summary>
		/// Returns null when the section is absent; callers must check for it.
		/// </summary>
		public static ResolverInfo[] GetLinkResolvers()
		{
			ResolverInfo[] rsINfos = (ResolverInfo[])ConfigurationSettings.GetConfig("pririno.web.mhtml/linkResolvers");
			return rsINfos;
		}
	}
}
