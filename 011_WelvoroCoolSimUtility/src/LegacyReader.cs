/*
 * Hooks a legacy reader into the utility: the constructor registers LoadModel and LoadCracLibrary
 * with the application, which calls them later with a file or a folder. Both share one reader
 * window, created on first use with the session directory as its scratch folder. LoadModel makes a
 * fresh document current in the current package and reads the .dtc beside the given name into it,
 * reporting failures to the message library. LoadCracLibrary reads five maker folders into the
 * application's first library.
 */
using System.Collections.Generic;
using System.IO;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.CoolSim;
using Welvoro.CoolSimUtility;

namespace CoolSimLegacy.Utility
{
    /// <summary>
    /// Registers PriroLio's legacy reader as the utility's loaders: a .gds/.dtc model is read
    /// into a new CoolSimDoc of the current package, and the CRAC definitions under a CoolSim
    /// folder (CoolSim_Files\CoolSim_Lib\CRAC_Lib\&lt;maker&gt; and User_Lib\CRAC_Lib) into the
    /// first library.
    /// </summary>
    public class LegacyReader
    {
        private CoolSimUtilityApp m_app;
        private PriroLio.MainWindow m_reader;

        public LegacyReader(CoolSimUtilityApp app)
        {
            m_app = app;
            app.AddLegacyLoader(LoadModel);
            app.AddLegacyCRACImport(LoadCracLibrary);
        }

        private PriroLio.MainWindow getReader(ICommContext context)
        {
            // Created once and then reused; CreateDirectory does nothing when the folder already
            // exists.
            if (m_reader == null)
            {
                m_reader = new PriroLio.MainWindow();
                m_reader.scratch_dir = m_app.GetSessionDirectory(context);
                Directory.CreateDirectory(m_reader.scratch_dir);
            }
            return m_reader;
        }

        public void LoadModel(string filename)
        {
            ICommContext context = m_app.Session.CurrentContext;
            // model.gds becomes model.dtc; a .dtc name comes back unchanged.
            string dtc = Path.ChangeExtension(filename, "dtc");
            CoolSimDoc doc = new CoolSimDoc();
            context.CurrentPackage.AddDocument(doc);
            context.CurrentDocument = doc;
            context.CurrentRootDocument = doc;
            // The messages are those PriroLio's own import shows.
            if (!File.Exists(dtc))
                m_app.GetMessageLibrary().AddError("File failed to load.", "File does not exist at the specified path: " + dtc, context);
            else if (!getReader(context).read2fileEx(doc, dtc))
                m_app.GetMessageLibrary().AddError("File failed to load.", dtc, context);
        }

        public void LoadCracLibrary(string folder)
        {
            ICommContext context = m_app.Session.CurrentContext;
            // Index 0 throws if the application has no library.
            ILibraryComm library = m_app.GetLibraries()[0];
            List<string> guids = new List<string>();
            // guids and pos are carried from one maker to the next, so each call continues from
            // where the previous one left them.
            int pos = 0;
            foreach (string maker in new string[] { "Liebert", "TopFlow_Liebert", "APC", "DataAire", "User Defined" })
            {
                getReader(context).loadCRACLibrary(maker, library, folder, guids, m_app.DropLegacyData, ref pos);
            }
        }
    }
}
