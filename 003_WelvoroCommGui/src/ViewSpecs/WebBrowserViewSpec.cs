/*
 * Describes a web browser view spec. Its Address state property starts at 'about:blank', and an
 * optional BlankHtml string, which is not a state property, starts null.
 */
using System.Collections.Concurrent;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Gui.Extensions;
using static System.Net.Mime.MediaTypeNames;
using Welvoro.Comm.Gui.ViewSpecGroups;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class WebBrowserViewSpec : NodeViewSpec
    {
        /// <summary>
        /// Defaults to about:blank, so Address is never null at construction, though it can still
        /// be set to null.
        /// </summary>
        private string m_uri = "about:blank";

        [StateProperty(FieldTypes.Text)]
        public virtual string Address { get { return m_uri; } set { m_uri = value; } }

        public virtual string BlankHtml { get; set; }

        public WebBrowserViewSpec()
        {
            m_type = ControlTypes.WebBrowser;
        }
    }
}
