using System;

namespace Welvoro.Comm.Base
{
    /// <summary>
    /// Names a group that the field will be tested with. The name will be the test that
    /// you will use in the utility SuperStress. For example, if you have a long field
    /// you want to be tested in the gantry tests, then you label it [StressTest("Gantry")].
    /// </summary>
    public class StressTestAttribute : Attribute
    {
        /// <summary>
        /// All three values are fixed at construction and read only through getters.
        /// </summary>
        private string m_testGroup;
        private bool m_isRequired;
        /// <summary>
        /// DefaultValues is a single string, not a list. The one-argument constructor leaves it
        /// empty, not null.
        /// </summary>
        private string m_defaultValues;
        /// <summary>
        /// The name of a test you want to use to stress test the atom. For example
        /// temprtcc, tempmr, stdaln, gantry, etc.
        /// </summary>
        public string TestGroup
        {
            get { return m_testGroup; }
        }
        /// <summary>
        /// True if that data is required to be set by the user prior to starting the test,
        /// i.e. you don't have a function that sets up this data for you.
        /// </summary>
        public bool IsRequried
        {
            // False unless the three-argument constructor passes true. The one- and two-argument
            // constructors both chain to it with false.
            get { return m_isRequired; }
        }
        /// <summary>
        /// Dafault values that the test group should use.
        /// </summary>
        public string DefaultValues
        {
            get { return m_defaultValues; }
        }
        /// <summary>
        /// Valid constructor.
        /// </summary>
        /// <param name="testGroup">The test group within the stress test, i.e. its name</param>
        /// <remarks>
        /// Default strings are set to null. Thus "IsRequried" is default to false.
        /// </remarks>
        public StressTestAttribute( string testGroup )
            : this( testGroup, "", false )
        {
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="testGroup">The name of the stress test group.</param>
        /// <param name="defaults">Defaults to use for the test.</param>
        public StressTestAttribute( string testGroup, string defaults )
            : this( testGroup, defaults, false )
        {
        }
        /// <summary>
        /// Valid construction constructor.
        /// </summary>
        /// <param name="testGroup">The name of the test group.</param>
        /// <param name="defaults">Defaults to use for the tests.</param>
        /// <param name="isRequried">True if the value is required to be set by the user first.</param>
        public StressTestAttribute( string testGroup, string defaults, bool isRequried )
        {
            // The group name is stored as given, with no check that a matching test exists.
            m_testGroup = testGroup;
            m_defaultValues = defaults;
            m_isRequired = isRequried;
        }
    }
}
