/*
 * A two-valued enum that separates servers from blank or gap entries. Server has the value 0 and
 * so is the default.
 */
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Forms.CanvasCtrl;
using Welvoro.CoolSim.Forms.CanvasCtrl.Utils;
using Welvoro.CoolSim.Forms.Controllers;

namespace Welvoro.CoolSim.Forms.Models
{
    public enum ServerType { Server, BlankOrGap }
}
