/*
 * Package spec type for the application; it adds nothing to PackageSpec.
 */
using Welvoro.Comm.Specs;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.CoolSim.Specs
{
    public class CoolsimPackageSpec : PackageSpec
    {        
    }
}
