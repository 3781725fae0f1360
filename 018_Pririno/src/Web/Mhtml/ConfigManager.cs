/*
 * Supplies the MIME handler list and the link resolver list. Each is read from its own section of
 * the application configuration and replaced by built-in defaults when the section returns null.
 */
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
		/// <summary>
		/// Private, so the class is used only through its static methods.
		/// </summary>
		private ConfigManager()
		{
		}

		public static MimeHandlerInfo[] GetMimeHandlers()
		{
			// A missing section yields the default handlers.
			ArrayList al = (ArrayList)ConfigurationSettings.GetConfig("pririno.web.mhtml/mimeHandlers");

			if(al != null)
			{
				MimeHandlerInfo[] infos = new MimeHandlerInfo[al.Count];
				// Copying into the typed array needs every element to be a MimeHandlerInfo.
				al.CopyTo(infos, 0);
				return infos;
			}
			else
			{
				// Specific patterns come first: the first handler whose pattern matches is used.
				return new MimeHandlerInfo[] {
					new MimeHandlerInfo(new HtmlContentHandler(), "text/html"),
					new MimeHandlerInfo(new StylesheetContentHandler(), "text/css"),
					new MimeHandlerInfo(new ScriptContentHandler(), "*/javascript"),
					new MimeHandlerInfo(new ScriptContentHandler(), "*/x-javascript"),
					new MimeHandlerInfo(new XmlContentHandler(), "*/xml"),
					new MimeHandlerInfo(new TextContentHandler(), "text/*"),
					new MimeHandlerInfo(new ImageContentHandler(), "image/*"),
					new MimeHandlerInfo(new AudioContentHandler(), "audio/*"),
					new MimeHandlerInfo(new BinaryContentHandler(), "*")
				};
			}
		}

		/// <summary>
		/// Returns the default resolvers when the section is absent.
		/// </summary>
		public static ResolverInfo[] GetLinkResolvers()
		{
			ResolverInfo[] rsINfos = (ResolverInfo[])ConfigurationSettings.GetConfig("pririno.web.mhtml/linkResolvers");
			if(rsINfos == null)
			{
				ILinkResolver[] resolvers = new ILinkResolver[] {
					new ImageLinkResolver(), new StylesheetLinkResolver(), new ScriptLinkResolver(),
					new FrameLinkResolver(), new AudioLinkResolver(), new XmlIslandLinkResolver() };
				rsINfos = new ResolverInfo[resolvers.Length];
				for(int i = 0; i < resolvers.Length; i++)
				{
					rsINfos[i] = new ResolverInfo();
					// Each default name is the class name, e.g. ImageLinkResolver.
					rsINfos[i].Name = resolvers[i].GetType().Name;
					rsINfos[i].Resolver = resolvers[i];
				}
			}
			return rsINfos;
		}
	}
}
