using System;
using Pririno.MhtmlLib.Media.Artifacts;

namespace Pririno.MhtmlLib.Collections
{
	/// <summary>
	/// Wrapper for the artifact filter that provides the user with
    /// a public interface apart from the interface required by the
    /// internal apis.
	/// </summary>
	public class ArtifactCollection
	{
		private ArtifactViewBase m_viewFilter = null;
        /// <summary>
        /// The constructor is internal, so only the library can choose which view a collection
        /// exposes.
        /// </summary>
        internal ArtifactCollection(ArtifactViewBase filter)
        {
            if (filter == null) throw new ArgumentNullException("filter", 
                "Must specify an appropriate artifact filter.  Without a filter, "
				+ "the collection does not know what artifacts should be made available." );

            m_viewFilter = filter;
        }

        public void Clear()
        {
            m_viewFilter.Clear();
        }

        /// <summary>
        /// Checks for existance of a specified Artifact
        /// </summary>
        /// <param name="value">Artifact to check for</param>
        /// <returns>True if the artifact exists.  False otherwise.</returns>
        /// <exception cref="ArgumentNullException">The value argument was null.</exception>
        public bool Contains(ArtifactBase value)
        {
            if (value == null) throw new ArgumentNullException("value");

            // Artifacts are keyed by Location.ToString(). Two artifacts with the same location
            // count as the same item, and a null Location throws a NullReferenceException.
            return (m_viewFilter.GetItemByKey(value.Location.ToString()) != null);
        }

        /// <summary>
        /// Adds an artifact to the collection
        /// </summary>
        /// <param name="value">Artifact to add</param>
        /// <exception cref="ArgumentNullException">The value argument was null.</exception>
        public void Add(ArtifactBase value)
        {
            if (value == null) throw new ArgumentNullException("value");

            // The same location key is used here, so whether a duplicate can be added depends on
            // the view.
            m_viewFilter.Add(value.Location.ToString(), value);
        }

        /// <summary>
        /// Gets the artifact at the specified position.
        /// </summary>
        /// <param name="index">Ordinal location of the item, relative to the page interchange.</param>
        /// <returns>ArtifactBase representing the specified object.</returns>
        /// <exception cref="ArgumentOutOfRangeException">The index was invalid.</exception>
        public ArtifactBase this[int index]
        {
            get 
            {
                // Count is checked first, which lets the view bring itself up to date before the
                // item is fetched.
                if (index < 0 || index >= Count) throw new ArgumentOutOfRangeException("index");

                return (ArtifactBase)m_viewFilter.GetItemByIndex(index);
            }
        }

        /// <summary>
        /// Returns the number of artifacts currently in the collection.
        /// </summary>
        public int Count
        {
            get { return m_viewFilter.Count; }
        }
	}
}
