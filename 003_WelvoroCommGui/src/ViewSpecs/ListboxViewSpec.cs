/*
 * Atom view spec over an IAtomListList value, shown with the ControlTypes.ListView control type.
 */
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class ListBoxViewSpec : AtomViewSpec<IAtomListList>
    {
        public ListBoxViewSpec() : base()
        {
            m_type = ControlTypes.ListView;
        }
    }
}
