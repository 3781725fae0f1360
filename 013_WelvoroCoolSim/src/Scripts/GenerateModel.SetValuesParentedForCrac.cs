/*
 * Emits a setval for a child placed relative to its parent: each of two points adds the child's
 * offsets to the parent's X and Z translation, and both sit at the parent's top height.
 */
using System.CodeDom.Compiler;
using Welvoro.Comm.Utils;

namespace Welvoro.CoolSim.Scripts
{
    public partial class GenerateModel : CompiledScriptEntry
    {
               
        
        private void SetValuesParentedForCrac( dynamic parentComm , dynamic childComm , string additionalValues)
        {

            dynamic translation = parentComm.Transform.Translation;
            // Both points share one Y, the parent's height plus its ceiling extension, so a height
            // of 3.0 with a 0.5 extension gives 3.5.
            var point1 =  new object[] { translation[0].Value + GetPoint1(childComm, 0), parentComm.Size.Y.Value + parentComm.CeilingExtensionHeight.Value,
                translation[2].Value + GetPoint1(childComm, 2) };

            PrintSetval(point1 ,  new object[]{translation[0].Value + GetPoint2(childComm, 0), parentComm.Size.Y.Value + parentComm.CeilingExtensionHeight.Value,
                translation[2].Value + GetPoint2(childComm, 2)},
                additionalValues);

        }
    }

}
