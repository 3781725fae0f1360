/*
 * A SpecSystem that accepts any non-null item for adding and defers to the base for null;
 * initialization is left entirely to the base.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    public class ThreadSpecSystem : SpecSystem
    {
		#region IBaseState implementation

        [LaunchableMethod("Container")]
		public override bool CanAddObject(ICommBase itemComm)
		{
            if(itemComm != null)
            {
				return true;
            }
            return base.CanAddObject(itemComm);
		}
		
		[LaunchableMethod("System")]
		public override void InitializeSystem(ICommContext context)
		{
            base.InitializeSystem(context);
		}
		
        #endregion
    }
}
