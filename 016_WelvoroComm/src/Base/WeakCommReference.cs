using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Represents a weak reference to a comm base object because db base class cannot
    /// hold a hard reference to its owner.
    /// </summary>
    /// <typeparam name="T"></typeparam>
	[Serializable]
    public class WeakCommReference<T> : WeakReference
                                    where T : ICommBase
    {
        /// <summary>
        /// Gets/Sets the actual COMMBASE reference... You need to cast this object upon
        /// retrieving it.
        /// </summary>
        public virtual T Reference
        {
            // The cast returns default(T), usually null, once the target has been collected.
            // Callers must check the result before use.
            get { return (T)base.Target; }
            set
            {
                // Replacing the target keeps the reference weak; this object never holds the owner
                // alive.
                base.Target = value;
            }
        }
        /// <summary>
        /// Gets the target as the proper type.
        /// </summary>
        public T Target
        {
            get
            {
                // Same cast as Reference. It hides WeakReference.Target with a typed, read-only
                // view.
                return (T)base.Target;
            }
        }
        /// <summary>
        /// Valid constructor to be used for creation.
        /// </summary>
        /// <param name="target">The COMMBASE object.</param>
        /// <returns></returns>
        public static WeakCommReference<T> Create(
                                            T target)
        {
            // The constructor is protected, so instances come only from this factory or from
            // subclasses.
            return new WeakCommReference<T>(target);
        }
        /// <summary>
        /// Generic constructor.
        /// </summary>
        protected WeakCommReference(
                                    T target )
            : base(
                target,
                false)
        {
        }
    }
}
