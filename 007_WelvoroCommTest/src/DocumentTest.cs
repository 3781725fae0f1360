using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using System.Xml.XPath;

namespace Welvoro.Comm.Test
{
	/// <summary>
	/// Summary description for DocumentTest
	/// </summary>
	[TestClass]
	public class DocumentTest
	{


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
		public void TestRenameChildCaseOnly()
		{
			var dc = new Welvoro.Comm.Containers.DocumentComm();
			var intComm = new IntegerComm();
			dc.Add("Crac", intComm);

			// A change of case alone keeps the new name, and the child is still found by it.
			intComm.Name = "CRAC";

			Assert.AreEqual("CRAC", intComm.Name);
			Assert.AreSame(intComm, dc["CRAC"]);
		}

		[TestMethod]
		public void TestAddTakenNameWithPlus()
		{
			var dc = new Welvoro.Comm.Containers.DocumentComm();
			var first = new IntegerComm();
			var second = new IntegerComm();
			dc.Add("C++", first);

			// The taken name holds regex metacharacters; the second child gets the next index.
			dc.Add("C++", second);

			Assert.AreEqual("C++ 1", second.Name);
			Assert.AreSame(second, dc["C++ 1"]);
		}

		[TestMethod]
		public void TestDocumentPath()
		{
			var dc = new Welvoro.Comm.Containers.DocumentComm();
			var expected = 1029304; // random number
			var intComm = new IntegerComm();

			dc.Add("MyInt", intComm);

			// The value is set after Add, so the document must reflect later changes to an atom it
			// already holds.
			intComm.Value = expected;

			// -1 stays if the query returns null, so that case fails the assertion.
			var actual = -1;
			var query = (System.Xml.XPath.XPathNodeIterator)dc.RunXPath("/Comm/Comms/Comm[Name='MyInt']/Value/text()");
			if (query != null)
			{
				// An XPathNodeIterator starts before its first node, so MoveNext must run before
				// Current is read.
				query.MoveNext();
				var node = query.Current;
				actual = query.Current.ValueAsInt;
			}
			Assert.AreEqual(actual, expected);


			actual = -1;
			// Only one IntegerComm in the result counts as a match; any other result leaves -1 and
			// fails.
			var colSearchResults = dc.PathSearch("/Name='MyInt'");
			if (colSearchResults.Count == 1 && colSearchResults[0] is Atoms.IntegerComm)
			{
				actual = ((Atoms.IntegerComm)colSearchResults[0]).Value;
				
			}
			Assert.AreEqual(actual, expected);

		}



	}
}
