/*
 * Abstract action base whose non-generic enumeration walks m_dataList, an inherited list, through
 * an explicit IEnumerable implementation.
 */
namespace Welvoro.Comm.Gui.Actions
{
    using System.Collections;
    using System.Collections.Generic;
    using Welvoro.Comm.Utils;
    using Base;
    using Commands;
    using Context;
    using Gui.Interfaces;
    using Singletons;


    public abstract class ActionHandler : ActionPathPropertyApply, IActionHandler
    {
        IEnumerator IEnumerable.GetEnumerator() => m_dataList.GetEnumerator();
    }
}
