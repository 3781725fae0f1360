/*
 * Generates test data for a library: SetLibrary has to run first to create the Library, and
 * AddTestItems then fills it. AddTestItems duplicates a template document, gives each atom a
 * random value, and sends the copies in batched insert requests. It also saves the library
 * description to library.xml in the library folder. Both methods are exposed through
 * LaunchableMethod under "LibraryTester".
 */
using System;
using System.Text;

using Welvoro.Comm.Atoms;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Utils {
    public class LibraryTester : ContainerComm {
        private ILibraryComm m_library;
        private string m_template;

        public ILibraryComm Library { get { return m_library; } set { m_library = value; } }
        public string Template { get { return m_template; } set { m_template = value; } }

        /// <summary>
        /// The path "local" makes a folder named "CommLibrary_" plus 5 random capital letters in
        /// the current directory. Any missing folder is created, and the context is not used.
        /// </summary>
        [LaunchableMethod("LibraryTester")]
        public void SetLibrary(string libraryPath, string connectionString, ICommContext context) {
            string tmpPath;
            LibraryComm aLibrary = new LibraryComm();
            aLibrary.ConnectionString = connectionString;

            if (libraryPath == "local") {
                tmpPath = System.IO.Directory.GetCurrentDirectory() + System.IO.Path.DirectorySeparatorChar + "CommLibrary_" + getRandomString(5, false, false);
            }
            else {
                tmpPath = libraryPath;
            }

            if (!(System.IO.Directory.Exists(tmpPath))) {
                System.IO.Directory.CreateDirectory(tmpPath);
            }

            aLibrary.LibraryPath = tmpPath;
            m_library = aLibrary;
        }

        /// <summary>
        /// Template must be "all"; any other value makes getTemplateComm return null, and the first
        /// Duplicate call then throws.
        /// </summary>
        [LaunchableMethod("LibraryTester")]
        public void AddTestItems(int numItems, ICommContext context) {
            // The check runs before subcount is incremented, so the first request executes holding
            // 11 items and each later one holds 10. For 25 items that gives batches of 11, 10 and
            // a final 4.
            int commsBeforeExecute = 10;

            PackageComm aRequest = new PackageComm();
            aRequest.Request.Action = Extensions.RequestAction.Insert;
            IDocumentComm templateComm = getTemplateComm(Template, context);

            string nameOrder = "AUTO_" + getRandomString(5, false, false);

            // perform insertions
            int count = 0;
            int subcount = 0;
            while (count < numItems) {
                // Each copy's name ends in the zero-padded counter, so item 42 ends in
                // "_00000042".
                IDocumentComm docComm = (IDocumentComm)templateComm.Duplicate(nameOrder + "_" + string.Format("{0:D8}", count));
                foreach (ICommBase comm in docComm) {
                    // Only the atoms of the copy change; File fields keep the template's value.
                    if (comm is IAtomComm) {
                        IAtomComm atomComm = (IAtomComm)comm;
                        switch (atomComm.FieldType) {
                            case FieldTypes.File:
                                break;
                            case FieldTypes.Boolean:
                                atomComm.RawValue = getRandomBool();
                                break;
                            case FieldTypes.Double:
                                // Gives a value in [0,1) scaled by 10 to a power from 0 to 7,
                                // since the upper bound of getRandomInt is exclusive.
                                atomComm.RawValue = getRandomDouble() * Math.Pow(10, getRandomInt(0, 8));
                                break;
                            case FieldTypes.Integer:
                                atomComm.RawValue = getRandomInt(0, 20000);
                                break;
                            case FieldTypes.String255:
                                atomComm.RawValue = getRandomString(25, true, true);
                                break;
                            case FieldTypes.String500:
                            case FieldTypes.Text:
                            default:
                                atomComm.ValueFromString(getRandomString(10, true, true));
                                break;
                        }
                    }
                }
                aRequest.Add(docComm);
                if (subcount == commsBeforeExecute) {
                    aRequest.Request.Execute(context);
                    aRequest.ClearAll();
                    subcount = 0;
                }
                count++;
                subcount++;
            }

            // TableName is set and library.xml saved before the final partial batch executes.
            Library.TableName = templateComm.TableName;
            CommFactory.SaveCommToDisk(
                Library.LibraryPath + System.IO.Path.DirectorySeparatorChar + "library.xml",
                Library, context
            );

            if (aRequest.Count > 0)
                aRequest.Request.Execute(context);
        }

        /// <summary>
        /// Only "all" produces a template, with one atom of each test type and a table name of
        /// "Comm_" plus 6 random capitals.
        /// </summary>
        private IDocumentComm getTemplateComm(string templateName, ICommContext context) {
            IDocumentComm ret = null;

            if (templateName == "all") {
                ret = new DocumentComm();
                ret.Add("TestInteger", new IntegerComm());
                ret.Add("TestDouble", new DoubleComm());
                ret.Add("TestString", new StringComm());
                ret.Add("TestBool", new BoolComm());
                ret.Add("TestFile", new FileComm());

                ret.TableName = "Comm_" + getRandomString(6, false, false);
            }

            return ret;
        }


        /// <summary>
        /// Each letter is floor(26 * r) + 65 with r in [0,1), so it falls between 'A' and 'Z'
        /// before any lower-casing.
        /// </summary>
        private static string getRandomString(int length, bool lowerCase, bool addSpaces) {
            StringBuilder builder = new StringBuilder();
            Random random = new Random();
            for (int i = 0; i < length; i++) {
                char ch = ((addSpaces) && (getRandomInt(1, 6) == 6)) ? ' ' : Convert.ToChar(Convert.ToInt32(
                    Math.Floor((double)(0x1a * random.NextDouble()) + 65.0)));
                builder.Append(ch);
            }

            if (lowerCase) {
                return builder.ToString().ToLower();
            }
            return builder.ToString();
        }

        /// <summary>
        /// Returns a value from min to max - 1.
        /// </summary>
        private static int getRandomInt(int min, int max) {
            Random rnd = new Random();
            return rnd.Next(min, max);
        }

        private static string getRandomFile(string path, int start, int end, string format) {
            const int maxTries = 500;

            Random rnd = new Random();
            string filename;

            for (int i = 0; i < maxTries; i++) {
                int index = rnd.Next(start, end);

                if (path.Length == 0) { path = System.IO.Directory.GetCurrentDirectory(); }
                filename = string.Format(format, index);

                if (System.IO.File.Exists(filename))
                    return filename;
            }

            return "";
        }

        /// <summary>
        /// Returns true only when the random double exceeds 0.5.
        /// </summary>
        private static bool getRandomBool() {
            double check = getRandomDouble();
            if (check > 0.5) {
                return true;
            }

            return false;
        }

        private static double getRandomDouble() {
            Random rnd = new Random();
            return rnd.NextDouble();
        }

    }

}
