/*
 * GUI spec that selects or deselects objects by guid; the list form takes a fire-event flag
 * instead of a context.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Specs
{
    public interface IApplicationSpec : IGuiSpec
    {
        void SelectObject(String guid, ICommContext context);
        void SelectObjects(List<string> guids, bool fireEvent);
        void DeselectObject(String guid, ICommContext context);
    }
}
