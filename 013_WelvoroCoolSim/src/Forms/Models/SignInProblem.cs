/*
 * Classifies sign-in problems. None has the value 0 and is the default, which leaves Account and
 * Connection as the two problem kinds.
 */
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.CoolSim.Forms.CanvasCtrl;
using Welvoro.CoolSim.Forms.Controllers;
using Welvoro.CoolSim.Forms.Views;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Forms.Models
{
    public enum SignInProblem { None, Account, Connection }

}
