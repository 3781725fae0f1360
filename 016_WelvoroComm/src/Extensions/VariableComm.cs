using Welvoro.Comm.Base;

namespace Welvoro.Comm.Extensions
{
    /// <summary>
    /// This is an object that can hold a quantity type
    /// (or null if not applicable).
    /// </summary>
    public class VariableComm: CommBase
    {
        private string m_quantity;

        [StateProperty(FieldTypes.String50)]
        public string Quantity
        {
            get { return m_quantity; }
            set { m_quantity = value; }
        }

    }
}
