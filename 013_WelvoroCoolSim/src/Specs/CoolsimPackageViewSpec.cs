/*
 * Package view spec for the application; it adds nothing to PackageViewSpec.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Gui.ViewSpecs;

namespace Welvoro.CoolSim.Specs
{
    public class CoolsimPackageViewSpec : PackageViewSpec
    {
    }
}
