/*
 * Marks the application view as a multi-document main window and makes Play do nothing but update
 * the current title.
 */
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Context;
namespace Welvoro.Comm.Gui.ViewSpecs
{
    public class MainMultiDocumentViewSpec : ApplicationViewSpec
    {
        public MainMultiDocumentViewSpec()
            : base()
        {
            m_type= ControlTypes.MainMultiDocument;
        }

			public override void Play(ICommContext context, bool recurse = false)
			{
				UpdateCurrentTitle(context);
			}
    }
}
