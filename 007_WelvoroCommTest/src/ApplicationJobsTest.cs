/*
 * Each test runs the application's jobs end to end in its own temporary directory. The jobs are:
 * making an atom from its type name, saving and reloading preferences, writing a package with a
 * document to a zip and reopening it, storing and querying documents in a library database,
 * undoing a change from a recycle snapshot, and running an external process on the application's
 * thread handler. Setup makes the directory and initializes the message library before each test.
 * Cleanup deletes the directory afterwards, so every file a test writes belongs under m_dir.
 */
using System.IO;
using Microsoft.VisualStudio.TestTools.UnitTesting;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Test
{
	/// <summary>
	/// The application's jobs as the program joins them: the application object, its preferences,
	/// its packages with their documents, and its commands.
	/// </summary>
	[TestClass]
	public class ApplicationJobsTest
	{
		private IApplicationComm m_app;
		private ICommContext m_context;
		private string m_dir;

		[TestInitialize]
		public void Setup()
		{
			// The GUID in "N" format gives 32 hex digits without hyphens, so each test gets a
			// directory that no earlier or parallel run has used.
			m_dir = Path.Combine(Path.GetTempPath(), "WelvoroCommTest-" + System.Guid.NewGuid().ToString("N"));
			Directory.CreateDirectory(m_dir);
			m_app = ApplicationManager.Instance.CurrentApplication;
			m_context = m_app.Session.CurrentContext;
			m_app.InitializeMessageLibrary(m_context);
		}

		[TestCleanup]
		public void Cleanup()
		{
			// The delete is recursive, so it also removes the preference file, the zip and the
			// library database the tests leave inside.
			Directory.Delete(m_dir, true);
		}

		[TestMethod]
		public void AtomIsCreatedByName()
		{
			// The factory is given the full type name as a string, and the test checks that it
			// builds that concrete type.
			ICommBase comm = CommFactory.GetComm("Welvoro.Comm.Atoms.DoubleComm");
			Assert.IsInstanceOfType(comm, typeof(DoubleComm));
		}

		[TestMethod]
		public void PreferencesAreSavedAndReadBack()
		{
			PreferencesComm prefs = new PreferencesComm();
			prefs.PreferencePath = Path.Combine(m_dir, "Preferences.xml");
			prefs.AddPreferenceStringValue("General/Units", "Default Unit System", "US", true, m_context);
			prefs.SavePreferences(m_context);

			// The reader is a new object that only shares the path, so "US" can come back only
			// through the saved file and not from memory.
			PreferencesComm again = new PreferencesComm();
			again.PreferencePath = prefs.PreferencePath;
			again.LoadPreferences(m_context);
			Assert.AreEqual("US", again.GetPreferenceAsString("General/Units", "Default Unit System", m_context));
		}

		[TestMethod]
		public void PackageWithDocumentIsSavedAndOpened()
		{
			PackageComm package = new PackageComm();
			m_app.AddPackage(package);
			DocumentComm document = new DocumentComm();
			document.Name = "Room";
			package.AddDocument(document);
			IntegerComm width = new IntegerComm();
			document.Add("Width", width);
			// The value is set after the integer is added to the document, and 42 is what must
			// survive the save and reopen.
			width.Value = 42;
			string file = Path.Combine(m_dir, "Project.zip");

			Assert.IsTrue(package.CreatePackage(file, m_context));

			PackageComm opened = new PackageComm();
			m_app.AddPackage(opened);
			opened.GetPackage(file, false, m_context);
			// The reopened document is found by the Name "Room" it had when saved.
			IContainerComm openedDocument = opened.GetDocument("Room");
			Assert.IsNotNull(openedDocument);
			Assert.AreEqual(42, ((IntegerComm)openedDocument["Width"]).Value);
		}

		/// <summary>
		/// Needs Firebird's client and embedded engine (Debian: firebird3.0-server).
		/// </summary>
		[TestMethod]
		public void LibraryKeepsDocumentInItsDatabase()
		{
			ILibraryComm library = ((IMainApplicationComm)m_app).CreateLibrary("Parts", m_dir, true, m_context);
			DocumentComm rack = new DocumentComm();
			rack.Name = "Rack A";
			IntegerComm width = new IntegerComm();
			rack.Add("Width", width);
			width.Value = 7;

			library.InsertInLibrary("Racks", rack, m_context);

			Assert.AreEqual(1, library.GetCommCount("Racks", m_context));
			IContainerComm stored = library.GetCommFromGuid("Racks", rack.GUID, m_context);
			Assert.AreEqual(7, ((IntegerComm)stored["Width"]).Value);
			// Only Name and Width are requested, yet the assertion below reads a GUID column, so
			// each row carries the GUID besides the requested columns.
			System.Data.DataTable page = library.GetPagedCommList(0, 10, "Name", true, "Racks", new System.Collections.Generic.List<string>() { "Name", "Width" }, m_context);
			Assert.AreEqual(1, page.Rows.Count);
			Assert.AreEqual(rack.GUID, page.Rows[0]["GUID"]);
		}

		[TestMethod]
		public void LibraryIsSearchedWithAQuery()
		{
			ILibraryComm library = ((IMainApplicationComm)m_app).CreateLibrary("Parts", m_dir, true, m_context);
			foreach (string name in new string[] { "Rack A", "Rack B" })
			{
				DocumentComm rack = new DocumentComm();
				rack.Name = name;
				library.InsertInLibrary("Racks", rack, m_context);
			}
			// Of the two inserted racks only "Rack A" matches, and "Rack C" matches nothing, so
			// the expected page holds exactly one of two rows.
			SQLExpressionComm query = new SQLExpressionComm() { TableName = "Racks", ExpressionText = "( NAME = 'Rack A' ) Or ( NAME = 'Rack C' )" };

			System.Data.DataTable page = library.GetPagedCommListWhere(0, 10, "Name", true, query, new System.Collections.Generic.List<string>() { "Name" }, m_context);
			Assert.AreEqual(1, page.Rows.Count);
		}

		[TestMethod]
		public void CommandIsUndone()
		{
			PackageComm package = new PackageComm();
			m_app.AddPackage(package);
			DocumentComm document = new DocumentComm();
			package.AddDocument(document);
			DocumentComm rack = new DocumentComm();
			document.Add("Rack", rack);
			IntegerComm width = new IntegerComm();
			rack.Add("Width", width);
			width.Value = 1;

			// Snapshots are taken once the program resumes them, as it does after opening a project.
			m_app.GetRecycleLibrary().ResumeTakingSnapShots(m_context);
			// The snapshot holds width 1; it is changed to 2 afterwards, so the undo must bring
			// back 1.
			m_app.GetRecycleLibrary().TakeSnapShot(document, rack, null, null, m_context);
			width.Value = 2;
			new UndoCommand().Run(m_app, new CommandEventArgs("UndoCommand", document, m_context, new System.Collections.Generic.Dictionary<string, object>()));

			Assert.AreEqual(1, ((IntegerComm)((IContainerComm)document["Rack"])["Width"]).Value);
		}

		[TestMethod]
		public void ProcessRunsOnTheApplicationsThreadHandler()
		{
			string file = Path.Combine(m_dir, "done.txt");
			// The path is wrapped in single quotes inside the shell command, so a temp path
			// containing spaces still reaches echo as one argument.
			RunProcessCommand command = new RunProcessCommand() { ProcessFileName = "/bin/sh", ProcessArgs = "-c \"echo done > '" + file + "'\"" };
			command.Run(m_app, new CommandEventArgs("RunProcess", m_app, m_context, new System.Collections.Generic.Dictionary<string, object>()));

			// This polls at most 300 times at 100 ms, about 30 seconds, and stops as soon as the
			// thread handler reports no running threads.
			for (int wait = 0; wait < 300 && m_app.ThreadHandler.HasRunningThreads(); wait++)
				System.Threading.Thread.Sleep(100);
			Assert.IsFalse(m_app.ThreadHandler.HasRunningThreads());
			// Trim drops the newline that echo appends.
			Assert.AreEqual("done", File.ReadAllText(file).Trim());
		}
	}
}
