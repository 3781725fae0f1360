/*
 * Defines a container that finds its children by name and a plain data class that carries search
 * state.
 */
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
    /// <summary>
    /// i.e. search class
    /// </summary>
    public class SearchComm : ContainerComm, ISearchComm
    {
        /// <summary>
        /// The children with that name, also below the direct children when recurse is set.
        /// </summary>
        public virtual ICommBase[] Find(string name, bool recurse)
        {
            List<ICommBase> found = new List<ICommBase>();
            // Matching uses string ==, which is ordinal and case-sensitive; matches keep the order
            // GetCommChildren returns, and with none the result is an empty array.
            foreach (ICommBase comm in GetCommChildren<ICommBase>(recurse))
            {
                if (comm.Name == name)
                    found.Add(comm);
            }
            return found.ToArray();
        }
    }

    /// <summary>
    /// Only public mutable fields and two constructors, with no behavior of its own.
    /// </summary>
    public class SearchPacket
    {
        public List<string> Terms;
        public List<int> Path;
        public List<int> FoundPath;
        public int CurrentDepth;
        public int FoundPos;
        public IContainerComm Top;
        public IContainerComm StartFrom;
        public ICommBase Current;
        public List<ICommBase> FoundItems;
        public bool IsStarted;
        public bool IsSearchNames;

        public SearchPacket()
        {
            // Starts with empty lists, zero counters, null references and both flags false.
            Terms = new List<string>();
            Path = new List<int>();
            FoundPath = new List<int>();
            FoundItems = new List<ICommBase>();
            CurrentDepth = 0;
            FoundPos = 0;
            Top = null;
            StartFrom = null;
            Current = null;
            IsStarted = false;
            IsSearchNames = false;
        }

        public SearchPacket(SearchPacket copyFrom)
        {
            // The lists are copied into new lists, so changing one packet's lists leaves the
            // other's alone, but the containers and items they refer to are shared.
            Terms = new List<string>(copyFrom.Terms);
            Path = new List<int>(copyFrom.Path);
            FoundPath = new List<int>(copyFrom.FoundPath);
            FoundItems = new List<ICommBase>(copyFrom.FoundItems);
            CurrentDepth = copyFrom.CurrentDepth;
            FoundPos = copyFrom.FoundPos;
            Top = copyFrom.Top;
            StartFrom = copyFrom.StartFrom;
            Current = copyFrom.Current;
            IsStarted = copyFrom.IsStarted;
            IsSearchNames = copyFrom.IsSearchNames;
        }
    }
}
