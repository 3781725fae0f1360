using System;
using System.Collections;
using System.Configuration;
using System.Xml;

using Pririno.Web.Mhtml.Exceptions;
using Pririno.MhtmlLib;
using Pririno.MhtmlLib.Media.Resolvers;

namespace Pririno.Web.Mhtml.Configuration
{
	/// <summary>
	/// Summary description for ResolverHandler.
	/// </summary>
	public class LinkResolverConfigurationHandler : IConfigurationSectionHandler
	{
		#region IConfigurationSectionHandler Members
		public object Create(object parent, object input, XmlNode node)
		{
			if(node == null)
				throw new ArgumentNullException("node");

			ArrayList data = new ArrayList();

			foreach(XmlElement child in node.SelectNodes("add"))
			{
				//
				//<add enabled="true" name="FocusedCssParser" type="Pririno.Web.Mhtml.Media.Resolvers.FocusedCssParser" />
				//

				//parse out the enabled flag.
				bool enabled = (child.Attributes["enabled"] == null || Boolean.Parse(child.Attributes["enabled"].Value));

				if(enabled)
				{
					//parse out the resolver name.
					string typeExp = child.Attributes["type"].Value;
					// A missing type or name attribute throws NullReferenceException.
					string resolverAlias = child.Attributes["name"].Value;

					//attempt to instantiate the type from the type tag.
					Type t = Type.GetType(typeExp);
					if(t == null)
						throw new TypeLoadException("The type '"+typeExp+"' could not be loaded.  It is not a recognized class.");
					if(typeof(ILinkResolver).IsAssignableFrom(t) == false)
						throw new TypeLoadException("The type '"+typeExp+"' must implement the ILinkResolver interface.");

					//call the default constructor explicitly.
					ILinkResolver resolver = (ILinkResolver)Activator.CreateInstance(t);
					
					// This tests the created instance, so the branch body runs for resolver
					// types that support it.
					if(resolver is IExpandedConfiguration)
					{
						//Supply the configuration parameters to the type if it supports it.
						((IExpandedConfiguration)resolver).InitializeContext(node);

						// Only the first child node of the add element is passed, and it is cast
						// to XmlElement.
						XmlNode confSection = child.FirstChild;
						if(confSection != null)
							((IExpandedConfiguration)resolver).InitializeContext((XmlElement)confSection);
					}

					ResolverInfo ri = new ResolverInfo();
					ri.Name = resolverAlias;
					ri.Resolver = resolver;

					data.Add(ri);
				}
			}

			// Disabled entries are left out, so the array may be empty.
			return (ResolverInfo[])data.ToArray(typeof(ResolverInfo));
		}
		#endregion
	}
}
