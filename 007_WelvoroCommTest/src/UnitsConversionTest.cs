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
		public void DateReadsBackAsWritten()
		{
			// A UTC date is written as its ToBinary value, a positive number, and must load as
			// the same date.
			System.DateTime date = new System.DateTime(2024, 5, 17, 8, 30, 0, System.DateTimeKind.Utc);
			Assert.AreEqual(date, Utils.StringUtilities.ConvertStringToObject(Utils.StringUtilities.ConvertObjectToString(date), typeof(System.DateTime)));
		}

		[TestMethod]
		public void ColorReadsBackAsWritten()
		{
			// A colour is written as its "R,G,B,A" numbers and must load with the same channels.
			System.Drawing.Color color = System.Drawing.Color.FromArgb(200, 10, 120, 250);
			Assert.AreEqual(color.ToArgb(), ((System.Drawing.Color)Utils.StringUtilities.ConvertStringToObject(Utils.StringUtilities.ConvertObjectToString(color), typeof(System.Drawing.Color))).ToArgb());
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
