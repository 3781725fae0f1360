/*
 * A view spec with no proxy control that only holds a row's size, its RowSizeType and its data
 * field type as state properties.
 */
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class RowViewSpec : NullProxyViewSpec
    {
        #region private members
        private RowSizeType m_rowType;
        private float m_size;
        private FieldTypes m_dataType;
        #endregion
        [StateProperty(FieldTypes.Float)]
        public float RowSize
        {
            get { return m_size; }
            set { m_size = value; }
        }

        /// <summary>
        /// RowType and DataType are enums but are stored as Text state properties.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public RowSizeType RowType
        {
            get { return m_rowType; }
            set { m_rowType = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public FieldTypes DataType
        {
            get { return m_dataType; }
            set { m_dataType = value; }
        }
    }
}
