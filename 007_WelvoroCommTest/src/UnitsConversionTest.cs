using Microsoft.VisualStudio.TestTools.UnitTesting;

namespace Welvoro.Comm.Test
{
	/// <summary>
	/// Summary description for UnitsConversionTest
	/// </summary>
	[TestClass]
	public class UnitsConversionTest
	{
		public UnitsConversionTest()
		{
			Singletons.UnitsManager.Instance.ReloadUnitsFromResource();
		}

		private TestContext testContextInstance;

		/// <summary>
		/// Gets or sets the test context which provides
		/// information about and functionality for the current test run.
		/// </summary>
		public TestContext TestContext
		{
			get
			{
				return testContextInstance;
			}
			set
			{
				testContextInstance = value;
			}
		}

		[TestMethod]
		public void TestLength()
		{
			// 10 m / 0.3048 m per foot = 32.808398950131235. AreEqual on doubles has no tolerance
			// here, so the result must match bit for bit.
			Assert.AreEqual(Singletons.UnitsManager.Instance.ConvertDouble(10, "Length", "m", "ft"), 32.808398950131235);
			// The round trip must give exactly 10, so the inverse factor must not add rounding
			// error.
			Assert.AreEqual(Singletons.UnitsManager.Instance.ConvertDouble(32.808398950131235, "Length", "ft", "m"), 10);

		}
	}
}
