using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using WeifenLuo.WinFormsUI.Docking;

namespace Welvoro.Comm.Gui.Extensions
{
    /// <summary>The status of the current object.</summary>
    public class ControlProxyStatus : Interfaces.IControlProxyStatus
    {
        #region Fields

        /// <summary>The m properties.</summary>
        private System.Collections.Generic.Dictionary<string, string> m_properties;
        /// <summary>The m toggles.</summary>
        private System.Collections.Generic.Dictionary<string, bool> m_toggles;

        #endregion

        #region Properties

        /// <summary>Gets or sets the properties.</summary>
        /// <value>The properties.</value>
        public System.Collections.Generic.Dictionary<string, string> Properties
        {
            get
            {
                return m_properties;
            }
            set
            {
                // The value is stored as given, so null is accepted here and would make ToString
                // throw on the Count read.
                m_properties = value;
            }
        }
        /// <summary>Gets or sets the toggles.</summary>
        /// <value>The toggles.</value>
        public System.Collections.Generic.Dictionary<string, bool> Toggles
        {
            get
            {
                return m_toggles;
            }
            set
            {
                m_toggles = value;
            }
        }

        #endregion

        #region Constructors
        
        /// <summary>
        /// Default constructor.
        /// </summary>
        public ControlProxyStatus()
        {
            // Both dictionaries start empty so ToString works on a new instance and lists a count
            // of zero for each section.
            m_properties = new Dictionary<string, string>();
            m_toggles = new Dictionary<string, bool>();
        }
        #endregion

        #region Methods

        /// <summary>
        /// Returns a string that represents the current object.
        /// </summary>
        /// <returns>A string that represents the current object.</returns>
        public override string ToString()
        {
            StringBuilder sb = new StringBuilder();
            int index = 0;
            // Lines end with a bare newline rather than Environment.NewLine, so the output uses
            // the same terminator on every platform.
            sb.AppendFormat("Properties: {0}\n", m_properties.Count);
            foreach (string key in m_properties.Keys)
            {
                // The index restarts at zero for each section, so a toggle and a property can
                // share a number; numbers identify a line only within its section.
                sb.AppendFormat("{0}: {1} = {2}\n", index++, key, m_properties[key]);
            }
            // Reset so the toggle listing is numbered from zero independently of the property
            // listing.
            index = 0;
            sb.AppendFormat("Toggles: {0}\n", m_toggles.Count);
            foreach (string key in m_toggles.Keys)
            {
                sb.AppendFormat("{0}: {1} = {2}\n", index++, key, m_toggles[key]);
            }
            return sb.ToString();
        }
        #endregion
    }
}
