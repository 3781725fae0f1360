/*
 * Declares a group of geometry items with a DataPath string, a membership test by name, an item
 * list, and calls that push properties using a context or an IGraphicsEngine.
 */
namespace Welvoro.Comm.Graphics.Interfaces
{
    using Welvoro.Comm.Atoms;
    using Welvoro.Comm.Context;
    using Welvoro.Graphics.Interfaces;
    using System.Collections.Generic;

    public interface IGeometryGroup
    {
        StringComm DataPath { get; }

        bool ContainsItem(string name);

        List<IGeometryGroup> GetAllItems();

        void UpdateGeometryProperties(ICommContext context);

        void UpadteEngine(IGraphicsEngine engine, ICommContext context);
    }
}
