using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Defines a method that can be targeted as an object that can be run.
    /// </summary>
    public class LaunchableMethodAttribute : Attribute
    {
        /// <summary>
        /// Set only by the constructor; the attribute exposes no setter, so the group is fixed once
        /// applied.
        /// </summary>
        private string m_group;
        /// <summary>
        /// The group to which the method belongs.
        /// </summary>
        public string Group
        {
            get { return m_group; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="group">The group to which the launchable will be found under.</param>
        public LaunchableMethodAttribute( string group )
        {
            // A null or empty group is stored as given; nothing here checks it.
            m_group = group;
        }
    }
}
