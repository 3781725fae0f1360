#region Using Declarations


using Welvoro.Comm.Base;


using System.Dynamic;


using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;


using Welvoro.Comm.Utils;


using Welvoro.Comm.Context;
using System.Windows.Forms;

using System.ComponentModel.Design;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Expressions;
#endregion

namespace Welvoro.Comm.Containers
{
}
