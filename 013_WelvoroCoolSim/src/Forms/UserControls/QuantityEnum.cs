/*
 * Lists four physical quantity kinds: power, volume flow rate, relative temperature and length.
 * Power is the default at value 0.
 */
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Specs;
using TextBox = System.Windows.Forms.TextBox;

namespace Welvoro.CoolSim.Forms.UserControls
{
    public enum QuantityEnum { Power, VolumeFlowRate, RelativeTemperature, Length }
}
