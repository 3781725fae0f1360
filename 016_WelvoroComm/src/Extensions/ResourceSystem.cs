using System.Collections;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;


namespace Welvoro.Comm.Extensions
{
    /**
     * \addtogroup Containers
     *  @{
     */

    /// <summary>
    /// A default 'Resource' system built on SpecSystem.
    /// It implements IResourceSystem and defers initialization, 
    /// command handling and cleanup to the base system.
    /// </summary>
    public class ResourceSystem : SpecSystem, IResourceSystem
    {
        /// <summary>
        /// Called by initialize to set up the system.
        /// </summary>
        /// <param name="context"></param>
        public override void InitializeSystem(ICommContext context)
        {
            base.InitializeSystem(context);
        }

        /// <summary>
        /// Standard timed event fire.
        /// </summary>
        /// <param name="context"></param>
        public override void Play(ICommContext context)
        {
        }

        /// <summary>
        /// Called by closesystem - perform cleanup logic here and not via callbacks.
        /// </summary>
        /// <param name="context"></param>
        public override void CloseSystem(ICommContext context)
        {
            base.CloseSystem(context);
        }

        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            base.HandleCommandEvent(sender, args);
        }

        /// <summary>
        /// Enumerates the base class's data list directly.
        /// </summary>
        public IEnumerator GetEnumerator()
        {
            return m_dataList.GetEnumerator();
        }
    }

    /** @} */
}
