/*
 * Graphics command keyed RefreshGeometryDocument whose data argument list names only
 * GraphicsDocument.
 */
namespace Welvoro.Comm.Graphics.Commands
{
    public class RefreshGeometryDocumentAction : GraphicsCommand
    {
        public RefreshGeometryDocumentAction() : base()
        {
            base.CommandKey = "RefreshGeometryDocument";

            m_dataArgPropertyNames = "GraphicsDocument";
        }
    }
}
