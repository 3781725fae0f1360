using Microsoft.VisualStudio.TestTools.UnitTesting;

namespace Welvoro.Comm.Test
{
	/// <summary>
	/// Summary description for CreateAtomsTest
	/// </summary>
	[TestClass]
	public class CreateAtomsTest
	{
		public CreateAtomsTest()
		{
			// MSTest makes a new instance for each test method, so the shared units singleton is
			// reloaded from its resource before every test.
			Singletons.UnitsManager.Instance.ReloadUnitsFromResource();
		}

		/// <summary>
		/// MSTest assigns this through the TestContext property.
		/// </summary>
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
		public void TestDoubleComm()
		{
			var expected = string.Empty;

			var actual = string.Empty;
			Assert.AreEqual(expected, actual);
		}

		[TestMethod]
		public void RestoreFileWithoutWorkingCopyKeepsTheStoredFile()
		{
			string stored = System.IO.Path.GetTempFileName();
			try
			{
				Atoms.FileComm file = new Atoms.FileComm(stored);
				try
				{
					file.RestoreFile(null);
				}
				catch (System.ArgumentException)
				{
				}
				Assert.IsTrue(System.IO.File.Exists(stored));
			}
			finally
			{
				System.IO.File.Delete(stored);
			}
		}

		[TestMethod]
		public void TestStringComm()
		{
			string expected = string.Empty;
			string actual = string.Empty;
			Assert.AreEqual(expected, actual);
		}

	}
}
