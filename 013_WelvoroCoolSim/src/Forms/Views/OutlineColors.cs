/*
 * Declares enums for outline row kinds, row visibility, a job's overall outcome and a stage's
 * state. Each one starts at zero, so Category, Visible, Checking and Waiting are their defaults.
 */
using System.ComponentModel;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.CoolSim.Forms.Models;
using Welvoro.CoolSim.Interfaces;

namespace Welvoro.CoolSim.Forms.Views
{
    public enum OutlineRowKind { Category, Entry, Member }
    public enum OutlineVisibility { Visible, Ghosted, Hidden }

    public enum JobOutcome { Checking, Running, Ready, Downloading, Downloaded, Failed, Stopped, Offline, Disconnected, Partial }
    public enum StageState { Waiting, Running, Done, Failed, Stopped }
}
