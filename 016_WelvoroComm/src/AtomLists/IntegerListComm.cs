using Welvoro.Comm;
using System.CodeDom;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.AtomLists
{
    /// <summary>
    /// An atom list that holds integer values to represent a set of integers.
    /// </summary>
    public class IntegerListComm : AtomList<IntegerComm, int>
    {
    }
}
