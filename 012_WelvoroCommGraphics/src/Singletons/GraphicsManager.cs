/*
 * Defines a class with a public parameterless constructor and one static lock object.
 */
namespace Welvoro.Comm.Graphics.Singletons
{
    public class GraphicsManager
    {
        #region Private Members

        /// <summary>
        /// Static, so every instance shares this one lock object.
        /// </summary>
        private static readonly object syncRoot = new object();
        #endregion
        /// <summary>
        /// CONSTRUCTOR:
        /// </summary>
        public GraphicsManager()
            : base()
        {
        }
    }
}
