namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Defines a method that can be launched that is a USER launchable.
    /// </summary>
    public class LaunchableUserMethodAttribute : LaunchableMethodAttribute
    {
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="group">The group the method belongs to.</param>
        public LaunchableUserMethodAttribute( string group )
            : base( group )
        {
        }
    }
}
