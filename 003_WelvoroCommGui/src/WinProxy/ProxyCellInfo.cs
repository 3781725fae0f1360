using Welvoro.Comm.Gui.Extensions;
using System.ComponentModel;
using System.Windows.Forms;


namespace Welvoro.Comm.Gui.WinProxy
{
    /// <summary>
    /// Class ProxyCellInfo.
    /// </summary>
    [DefaultProperty("Name")]
    [Category("ProxyCell")]
    [Description("ProxyCell class")]
    public class ProxyCellInfo
    {
        /// <summary>
        /// My m_name
        /// </summary>
        private string m_name;
        /// <summary>
        /// My proxy column
        /// </summary>
        protected int m_proxyColumn;
        /// <summary>
        /// My proxy column span
        /// </summary>
        protected int m_proxyColumnSpan;
        /// <summary>
        /// My proxy row
        /// </summary>
        protected int m_proxyRow;
        /// <summary>
        /// My proxy row span
        /// </summary>
        protected int m_proxyRowSpan;
        /// <summary>
        /// My proxy proxy
        /// </summary>
        protected ControlProxy m_proxyProxy;
        /// <summary>
        /// My proxy item
        /// </summary>
        protected Control m_proxyItem;

        /// <summary>
        /// Gets or sets the name.
        /// </summary>
        /// <value>The name.</value>
        [Category("ProxyCell")]
        [Description("Name")]
        public string Name
        {
            get
            {
                // Falls back to Proxy.Name and caches it on first read, so a later rename of the
                // proxy is not picked up. Proxy must be set before reading Name when no name was
                // given, or the read throws NullReferenceException. Setting null or "" restores
                // the fallback.
                if (string.IsNullOrEmpty(this.m_name))
                {
                    this.m_name = this.Proxy.Name;
                }
                return this.m_name;
            }
            set
            {
                this.m_name = value;
            }
        }

        /// <summary>
        /// Gets or sets the column.
        /// </summary>
        /// <value>The column.</value>
        [Category("ProxyCell")]
        [Description("Column")]
        public int Column
        {
            get
            {
                return this.m_proxyColumn;
            }
            set
            {
                // Stored as given, with no range check; negative values are kept.
                this.m_proxyColumn = value;
            }
        }

        /// <summary>
        /// Gets or sets the column span.
        /// </summary>
        /// <value>The column span.</value>
        [Category("ProxyCell")]
        [Description("ColumnSpan")]
        public int ColumnSpan
        {
            get
            {
                return this.m_proxyColumnSpan;
            }
            set
            {
                this.m_proxyColumnSpan = value;
            }
        }

        /// <summary>
        /// Gets or sets the row.
        /// </summary>
        /// <value>The row.</value>
        [Category("ProxyCell")]
        [Description("Row")]
        public int Row
        {
            get
            {
                return this.m_proxyRow;
            }
            set
            {
                this.m_proxyRow = value;
            }
        }

        /// <summary>
        /// Gets or sets the row span.
        /// </summary>
        /// <value>The row span.</value>
        [Category("ProxyCell")]
        [Description("RowSpan")]
        public int RowSpan
        {
            get
            {
                return this.m_proxyRowSpan;
            }
            set
            {
                this.m_proxyRowSpan = value;
            }
        }

        /// <summary>
        /// Gets or sets the proxy.
        /// </summary>
        /// <value>The proxy.</value>
        [Category("ProxyCell")]
        [Description("IControlProxy")]
        public ControlProxy Proxy
        {
            get
            {
                return this.m_proxyProxy;
            }
            set
            {
                this.m_proxyProxy = value;
            }
        }

        /// <summary>
        /// Gets or sets the item.
        /// </summary>
        /// <value>The item.</value>
        [Category("ProxyCell")]
        [Description("Item")]
        public Control Item
        {
            get
            {
                return this.m_proxyItem;
            }
            set
            {
                this.m_proxyItem = value;
            }
        }

        /// <summary>
        /// Initializes a new instance of the <see cref="ProxyCellInfo"/> class.
        /// </summary>
        public ProxyCellInfo()
        {
            // By default the cell sits at row 0, column 0 and spans one row and one column, so
            // setting only Proxy still yields a valid single cell.
            this.m_proxyColumn = 0;
            this.m_proxyColumnSpan = 1;
            this.m_proxyRow = 0;
            this.m_proxyRowSpan = 1;
        }
    }
}
