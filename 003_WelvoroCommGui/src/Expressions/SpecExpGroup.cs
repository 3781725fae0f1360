/*
 * Expression group that carries, through ViewSpec, the view spec its subclasses read when they are
 * evaluated.
 */
namespace Welvoro.Comm.Gui.Expressions
{
    using Welvoro.Comm.Expressions;
    using Interfaces;


    public class SpecExpGroup : ExpressionGroup
    {
        protected IViewSpec m_spec;

        public IViewSpec ViewSpec
        {
            get { return m_spec; }
            set { m_spec = value; }
        }
    }
}
