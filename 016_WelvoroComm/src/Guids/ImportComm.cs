/*
 * Imports comms from CSV or XML text into a parent container found by path, and reports the
 * outcome as an HTML fragment. The input text or file, input type, parent path and overwrite flags
 * are StateProperty fields set before the call. PerformImport reads the input and writes it to a
 * temp file for an Importer. It then looks up the parent with FindObject, runs the import and, on
 * success, returns a numbered list of the imported comms.
 */
using System;
using System.IO;
using System.Text;
using Welvoro.Comm.Context;
using Welvoro.Comm.Base;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Guids
{
    public class ImportComm : Containers.DocumentComm
    {
        /// <summary>
        /// Input can come from a file path or from text, and PerformImport prefers InputText when
        /// both are set.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        public virtual string InputFilePath
        {
            get { return m_inputFile; }
            set { m_inputFile = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string InputText
        {
            get { return m_inputText; }
            set { m_inputText = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string TransformFilePath
        {
            get { return m_transformFile; }
            set { m_transformFile = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string TransformText
        {
            get { return m_transformText; }
            set { m_transformText = value; }
        }

        [StateProperty(FieldTypes.String500)]
        public virtual string CommTypeName
        {
            get { return m_commTypeName; }
            set { m_commTypeName = value; }
        }

        [StateProperty(FieldTypes.Text)]
        public virtual string ParentPath
        {
            get { return m_parentPath; }
            set { m_parentPath = value; }
        }

        /// <summary>
        /// Enum settings use the String50 field type, and the constructor starts them at Direct and
        /// CSV.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        public virtual ImportCommTransformType TransformType
        {
            get { return m_importType; }
            set { m_importType = value; }
        }

        [StateProperty(FieldTypes.String50)]
        public virtual ImportCommInputType ImportInputType
        {
            get { return m_importInputType; }
            set { m_importInputType = value; }
        }

        /// <summary>
        /// Overwrite and IgnoreParentInXML are passed to the Importer only in the XML and CSO
        /// branches; the CSV branch leaves the Importer's own values.
        /// </summary>
        [StateProperty(FieldTypes.Boolean)]
        public virtual bool Overwrite
        {
            get { return m_overwrite; }
            set { m_overwrite = value; }
        }

        [StateProperty(FieldTypes.Boolean)]
        public virtual bool IgnoreParentInXML
        {
            get { return m_ignoreParentInXML; }
            set { m_ignoreParentInXML = value; }
        }

        private ImportCommTransformType m_importType;
        private ImportCommInputType m_importInputType;

        private string m_inputText;
        private string m_inputFile;

        private string m_transformFile;
        private string m_transformText;

        private string m_commTypeName;

        private string m_parentPath;

        private bool m_overwrite;
        private bool m_ignoreParentInXML;

        /// <summary>
        /// ParentPath starts as the literal "$(CurrentRootDocument)" and is handed to FindObject
        /// unchanged.
        /// </summary>
        public ImportComm() : base()
        {
            m_importType = ImportCommTransformType.Direct;
            m_importInputType = ImportCommInputType.CSV;
            m_parentPath = "$(CurrentRootDocument)";
        }

        public virtual string PerformImport(RunResultComm outcont, ICommContext context)
        {
            // Stays empty when InputText is empty and the file path is empty or names no existing
            // file; the import then runs on an empty temp file.
            string text = string.Empty;

            if (!string.IsNullOrEmpty(InputText))
            {
                text = InputText;
            }
            else if (!string.IsNullOrEmpty(InputFilePath) && File.Exists(InputFilePath))
            {
                text = File.ReadAllText(InputFilePath);
            }

            // CSV maps to ImportType.CommaDelimList, and XML and CSO both map to ImportType.XML.
            if (ImportInputType == ImportCommInputType.CSV)
            {
                var imp = new Importer();

                imp.Type = ImportType.CommaDelimList;

                // The Importer receives its input only through InputPath, so the text is written
                // to a temp file. GetTempFileName creates that file, which is deleted and then
                // written anew with the text.
                var temppath = System.IO.Path.GetTempFileName();
                File.Delete(temppath);
                File.WriteAllText(temppath, text);
                imp.InputPath = temppath;

                // Resolves ParentPath in this context to the container that receives the imported
                // comms.
                var parentdoc = this.FindObject<IContainerComm>(this.ParentPath, context);

                // A false result returns the plain "Import failed." text with no further detail.
                if (!imp.PerformImport(parentdoc, context))
                {
                    return "Import failed.";
                }
                else
                {
                    // Builds one numbered line per imported comm, starting at 1, with its ToString
                    // HTML-encoded; comms X and Y give "1: X<br/>\n2: Y<br/>\n".
                    var listbuild = new StringBuilder();
                    int ctr = 1;
                    foreach (var item in imp.Comms)
                    {
                        listbuild.AppendFormat("{0}: {1}<br/>\n", ctr++, System.Net.WebUtility.HtmlEncode(item.ToString()));
                    }
                    // The count from imp.Comms is shown in bold, followed by the list and a final
                    // newline.
                    var resp = string.Format(
                        "Import Successful: <b>{0}</b><br/>\n" +
                        "{1}\n",
                        imp.Comms.Count, listbuild);
                    return resp;
                }
            }
            else if (ImportInputType == ImportCommInputType.XML)
            {
                // Same steps as the CSV branch, but with ImportType.XML and with Overwrite and
                // IgnoreParentInXML copied onto the Importer.
                var imp = new Importer();

                imp.Type = ImportType.XML;

                var temppath = System.IO.Path.GetTempFileName();
                File.Delete(temppath);
                File.WriteAllText(temppath, text);
                imp.InputPath = temppath;

                imp.Overwrite = this.Overwrite;
                imp.IgnoreRootInXML = this.IgnoreParentInXML;

                var parentdoc = this.FindObject<IContainerComm>(this.ParentPath, context);

                if (!imp.PerformImport(parentdoc, context))
                {
                    return "Import failed.";
                }
                else
                {
                    var listbuild = new StringBuilder();
                    int ctr = 1;
                    foreach (var item in imp.Comms)
                    {
                        listbuild.AppendFormat("{0}: {1}<br/>\n", ctr++, System.Net.WebUtility.HtmlEncode(item.ToString()));
                    }
                    var resp = string.Format(
                        "Import Successful: <b>{0}</b><br/>\n" +
                        "{1}\n",
                        imp.Comms.Count, listbuild);
                    return resp;
                }
            }
            else if (ImportInputType == ImportCommInputType.CSO)
            {
                // CSO follows exactly the XML path, with the same import type and flags.
                var imp = new Importer();

                imp.Type = ImportType.XML;

                var temppath = System.IO.Path.GetTempFileName();
                File.Delete(temppath);
                File.WriteAllText(temppath, text);
                imp.InputPath = temppath;

                imp.Overwrite = this.Overwrite;
                imp.IgnoreRootInXML = this.IgnoreParentInXML;

                var parentdoc = this.FindObject<IContainerComm>(this.ParentPath, context);

                if (!imp.PerformImport(parentdoc, context))
                {
                    return "Import failed.";
                }
                else
                {
                    var listbuild = new StringBuilder();
                    int ctr = 1;
                    foreach (var item in imp.Comms)
                    {
                        listbuild.AppendFormat("{0}: {1}<br/>\n", ctr++, System.Net.WebUtility.HtmlEncode(item.ToString()));
                    }
                    var resp = string.Format(
                        "Import Successful: <b>{0}</b><br/>\n" +
                        "{1}\n",
                        imp.Comms.Count, listbuild);
                    return resp;
                }
            }

            // Any other input type returns this status without importing, even though the input
            // text has already been read.
            return "Import Status: Native not implemented";
        }
    }
}
