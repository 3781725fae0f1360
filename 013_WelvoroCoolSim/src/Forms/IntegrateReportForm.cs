/*
 * Lets the user attach an already computed report to the open CoolSim project. Integrate keeps
 * only the folder of the path picked with Browse and extracts the result.zip found there into a
 * files folder beside it. It then checks that the project's short file name, after
 * replaceBadChars, appears in the report HTML. On a match it builds a Report file grouping in the
 * package and updates the package's Remote settings. It then shows the report and runs Save As.
 * The files folder is deleted afterwards.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Runtime.InteropServices;
using System.Linq;
using System.Text;
using System.Windows.Forms;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.AtomLists;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui;
using Welvoro.Comm.Gui.Actions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Utils;
using Welvoro.CoolSim;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Comms;
using Welvoro.CoolSim.Forms;
using Welvoro.CoolSim.DataComms;
using System.IO.Compression;

namespace Welvoro.CoolSim.Forms
{
    public class IntegrateReportForm : Form
    {
        // Required designer variable.
        private System.ComponentModel.Container components = null;

        protected String m_reportDir = null;
        protected bool m_downloaded = false;
        protected bool m_sentToRSF = false;
        protected String m_reportName = null;
        protected String m_reportMainFileName = null;
        protected String m_jobID = null;
        protected IStandardFormView m_rsfDialog = null;
        protected ICommContext m_context;
        protected CoolSimApplication m_app;
        protected ApplicationViewSpec m_appSpec;
        protected DocumentComm m_doc;
        protected CoolSimPackage m_package;
        protected System.Windows.Threading.Dispatcher m_dispatcher;

        /// <summary>
        /// a dir for getting results if not downloaded.
        /// </summary>
        [StateProperty(FieldTypes.Text)]
        [Category("ReportComm"), Description("The report directory.")]
        public virtual string ReportDir
        {
            set { m_reportDir = value; }
            get { return m_reportDir; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ReportComm"), Description("The report name.")]
        public String ReportName
        {
            get { return m_reportName; }
            set { m_reportName = value; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ReportComm"), Description("The main report html file.")]
        public virtual string MainReportFileName
        {
            set { m_reportMainFileName = value; }
            get { return m_reportMainFileName; }
        }

        [StateProperty(FieldTypes.Text)]
        [Category("ReportComm"), Description("The job ID.")]
        public virtual string JobID
        {
            set { m_jobID = value; }
            get { return m_jobID; }
        }

        private OpenFileDialog openFileDialog1;
        private TextBox txtFilePath;
        private Button btnBrowseFile;
        private Button btnIntegrateReport;
        private GroupBox groupBox1;
        private Button btnCancel;

        public IntegrateReportForm(ICommContext context)
        {
            InitializeComponent();
            m_context = context;
            // The casts require the context to hold a CoolSim application, package and document.
            // Any other type throws InvalidCastException before the form is shown.
            m_app = (CoolSimApplication)context.CurrentApplication;
            m_appSpec = (ApplicationViewSpec)m_app.AppSpec;
            m_doc = (DocumentComm)context.CurrentRootDocument;
            m_package = (CoolSimPackage)context.CurrentPackage;
            // Integrate stores this default as Report File Name unless MainReportFileName is
            // changed first. The HTML read for the name check uses the same literal name, not this
            // field.
            m_reportMainFileName = "data_center_report.html";
        }
       
        /// <summary>
        /// Only an OK result changes the path box. Because the box is read-only, this is how the
        /// user fills it, and the designer's filter offers .zip files only.
        /// </summary>
        private void btnBrowseFile_Click(object sender, EventArgs e)
        {
            DialogResult res = openFileDialog1.ShowDialog();
            if (res != DialogResult.OK)
                return;

            String fullName = openFileDialog1.FileName;

            try
            {
                txtFilePath.Text = fullName;
            }
            catch (IOException)
            {
            }
        }

        private void btnIntegrateReport_Click(object sender, EventArgs e)
        {
            // The open document must have a non-empty ProjectID. Otherwise only a warning is shown
            // and the form stays open.
            if (((CoolSimDoc)m_app.CurrentContext.CurrentRootDocument).ProjectID.Value != "")
            {
                // Report Directory & File Name 변수에 저장
                string filepath = txtFilePath.Text.Trim();
                string fileDirectory = string.Empty;
                if (filepath != string.Empty)
                {
                    // Only the folder of the chosen file is kept. The archive opened below is
                    // always result.zip in that folder, whatever file name was picked.
                    fileDirectory = Path.GetDirectoryName(txtFilePath.Text.Trim());
                }

                // Passes once a folder was derived. An empty path leaves fileDirectory empty, so
                // the warning near the end is shown and the form stays open for another pick.
                if (fileDirectory != string.Empty || fileDirectory != "")
                {
                    // An existing child named Report means a report is already attached. That case
                    // only shows a message and closes the form.
                    FileGroupingComm ReportFiles = (FileGroupingComm)m_package.GetChildByName("Report");
                    
                    bool UseCracFailureAnalysis = false;
                    
                    // The CRAC Parameter Variation child decides the expected layout. With
                    // UseCracFailureAnalysis on, results come as result{i}.zip archives inside
                    // files\result. Otherwise they are plain files directly in files.
                    CracFailureAnalysisComm cracFailureAnalysis = (CracFailureAnalysisComm)((IContainerComm)m_app.CurrentContext.CurrentPackage)["CRAC Parameter Variation"];
                    if (cracFailureAnalysis != null && cracFailureAnalysis.UseCracFailureAnalysis == true)
                    {
                        UseCracFailureAnalysis = true;
                    }

                    if (ReportFiles == null)
                    {
                        // report zip 파일 경로입니다.
                        string LogFilePath = fileDirectory + @"\result.zip";
                        // report zip 파일 읽기
                        using (ZipArchive archive = PackageZip.OpenRead(LogFilePath.Trim()))
                        {
                            // The extraction folder sits next to the chosen file. CreateDirectory
                            // does nothing if it already exists, and the folder is deleted again
                            // at the end.
                            string path = fileDirectory + @"\files";

                            System.IO.Directory.CreateDirectory(path);
                            PackageZip.ExtractAll(archive, path);
                        }

                        // Gives the project name in the form the HTML is searched for. For
                        // example, "Hall A-2.v1" becomes "Hall_A_2_v1".
                        string Name = replaceBadChars(((CoolSimPackage)m_context.CurrentPackage).LastKnownShortFileName);
                        // result.zip을 Unzip한 자료가 총 몇 개인가
                        int count = new DirectoryInfo(fileDirectory + @"\files").GetFileSystemInfos().Count();
                        // Report에 들어갈 html 파일 읽기
                        string[] ReportHTML = count <= 1 ? 
                            File.ReadAllLines(fileDirectory + @"\files\result\" + "data_center_report.html") : // result.zip 하나 밖에 없으면
                            File.ReadAllLines(fileDirectory + @"\files\" + "data_center_report.html");

                        // The HTML comes from files\result when extraction produced at most one
                        // entry, such as a single result folder. Otherwise it comes from files
                        // itself. The scan below stops at the first line that contains the name as
                        // a substring.
                        bool foundname = false;

                        foreach (string Line in ReportHTML)
                        {
                            if (Line.Contains(Name))
                            {
                                foundname = true;
                                break;
                            }
                        }

                        // On no match nothing is added to the package and only the warning is
                        // shown. Cleanup and Close still run.
                        if (foundname)
                        {
                            // Report AtomList에 넣기
                            ReportFiles = new FileGroupingComm();
                            ReportFiles.Name = "Report";
                            ReportFiles.TargetDirectory = FileDirectoryAreas.Output;
                            // The grouping is added to the package before it is filled, with
                            // Output as its target area. Each file atom below is added to its
                            // grouping before SetFile gives it the extracted file's path.
                            m_package.Add(ReportFiles);
                            
                            ReportFiles.Atoms.Clear();

                            if (!UseCracFailureAnalysis)
                            {
                                DirectoryInfo ResultDataFiles = new DirectoryInfo(fileDirectory + @"\files");
                                DirectoryInfo[] dirs = ResultDataFiles.GetDirectories();
                                // Only files directly inside files are attached, each under its
                                // name with extension and with IsOwner set. Subfolders are not
                                // walked in this branch.
                                FileInfo[] JobIndex = ResultDataFiles.GetFiles("*.*");

                                foreach (FileInfo fi in JobIndex)
                                {
                                    if (File.Exists(fi.FullName))
                                    {
                                        FileComm report_fi = new FileComm();
                                        report_fi.Name = fi.Name; // 확장자 같이 있음 
                                        report_fi.IsOwner = true;
                                        ReportFiles.Add(report_fi);
                                        report_fi.SetFile(fi.FullName,m_context);
                                    }
                                }
                            }
                            else
                            {
                                SortedList sortedReports = new SortedList();
                                // Keys run from Result0 to ResultN-1, with values result0.zip and
                                // so on. SortedList orders keys as strings, so with 12 runs
                                // Result10 and Result11 come before Result2, and the archives are
                                // extracted in that order.
                                SortedList sortedReportsInFolder = new SortedList();
                                // Report Scenario Count
                                int ResultCount = cracFailureAnalysis.RunDataContainer.Count;

                                sortedReports.Add("Main HTML File ", this.MainReportFileName);
                                sortedReports.Clear();
                                // parsing result.zip
                                for (int i = 0; i < ResultCount; i++)
                                {
                                    String childname = "result" + i.ToString() + ".zip";
                                    sortedReports.Add("Result" + i.ToString(), childname); // parsing result0.zip, result1.zip 여러 개
                                    sortedReportsInFolder.Add("Result" + i.ToString(), childname);
                                    sortedReports.Clear();
                                }

                                for (int i = 0; i < sortedReportsInFolder.Count; i++)
                                {
                                    // Each result{i}.zip is read from files\result and unpacked
                                    // into that same folder, so every run shares one extraction
                                    // root.
                                    LogFilePath = fileDirectory + @"\files\result\" + sortedReportsInFolder.GetByIndex(i);
                                    if (String.Compare(System.IO.Path.GetExtension(LogFilePath), ".zip", true) == 0) //.zip확장자 파일만
                                    {
                                        using (ZipArchive archive = PackageZip.OpenRead(LogFilePath.Trim()))
                                        {
                                            string path = fileDirectory + @"\files\result";

                                            System.IO.Directory.CreateDirectory(path);
                                            PackageZip.ExtractAll(archive, path);
                                        }
                                    }
                                }

                                // Each entry in files\result becomes one atom. A folder becomes a
                                // nested grouping named after it that holds that folder's
                                // top-level files. A plain file, including the result{i}.zip
                                // archives themselves, is attached directly to Report.
                                FileSystemInfo[] folderinfiles = new DirectoryInfo(fileDirectory + @"\files\result").GetFileSystemInfos();
                                foreach (FileSystemInfo fi in folderinfiles)
                                {
                                    if ((fi.Attributes & FileAttributes.Directory) == FileAttributes.Directory)
                                    {

                                        FileGroupingComm ReportFilesInFolder = new FileGroupingComm();
                                        ReportFilesInFolder.Name = fi.Name;
                                        ReportFilesInFolder.TargetDirectory = FileDirectoryAreas.Output;
                                        ReportFiles.Add(ReportFilesInFolder);

                                        DirectoryInfo resultFolder = new DirectoryInfo(fileDirectory + @"\files\result\" + fi.Name);
                                        FileInfo[] JobIndex = resultFolder.GetFiles("*.*");

                                        foreach (FileInfo fiInfolder in JobIndex)
                                        {
                                            if (File.Exists(fiInfolder.FullName))
                                            {
                                                FileComm report_fiInfolder = new FileComm();
                                                report_fiInfolder.Name = fiInfolder.Name;
                                                report_fiInfolder.IsOwner = true;
                                                ReportFilesInFolder.Add(report_fiInfolder);
                                                report_fiInfolder.SetFile(fiInfolder.FullName,m_context);
                                            }
                                        }
                                    }
                                    else
                                    {
                                        FileComm report_fidir = new FileComm();
                                        report_fidir.Name = fi.Name;
                                        report_fidir.IsOwner = true;
                                        ReportFiles.Add(report_fidir);
                                        report_fidir.SetFile(fi.FullName,m_context);
                                    }
                                }

                                sortedReportsInFolder.Clear();
                            }

                            // Report을 가져온 목적이 '해석된 Result를 가져온다. '이므로, Downloaded From RSF를 True로 설정
                            BoolComm downloadedFromRSF = (BoolComm)m_package.Remote.GetChildByName("Downloaded From RSF");
                            // The setting is created under Remote only when absent. Its name is
                            // set after Add in both cases, and its value is forced to true.
                            if (downloadedFromRSF == null)
                            {
                                downloadedFromRSF = new BoolComm();
                                m_package.Remote.Add(downloadedFromRSF);
                            }

                            downloadedFromRSF.Name = "Downloaded From RSF";
                            downloadedFromRSF.Value = true;

                            // The open of a downloaded package finds its report page under this name.
                            StringComm reportFileName = (StringComm)m_package.Remote.GetChildByName("Report File Name");
                            if (reportFileName == null)
                            {
                                reportFileName = new StringComm();
                                reportFileName.Name = "Report File Name";
                                m_package.Remote.Add(reportFileName);
                            }
                            reportFileName.Value = MainReportFileName;
                            
                            // Marks the package changed, so the new grouping and settings count as
                            // unsaved edits when Save As runs.
                            m_package.IsModified = true;

                            // Report Document를 API에서 활용할 수 있도록 ReportComm 만들기; 화면 뜨게 하기
                            ReportComm commonReport = new ReportComm(ReportFiles.Name, m_context);

                            // The report is shown before Save As runs. ReportComm gets the
                            // grouping's name, Report, rather than the grouping itself.
                            commonReport.ShowReport();

                            //Save As 호출 추가
                            Dictionary<String, Object> p = new Dictionary<string, object>();
                            CommandEventArgs commandArgs = new CommandEventArgs("Save", "target", this.m_context, p);
                            Welvoro.Comm.Gui.Actions.ActionRunCommand actionSaveTest = new Welvoro.Comm.Gui.Actions.ActionRunCommand();
                            // TargetPaths addresses CmdSaveAs under the first Commands entry of
                            // the current application, and CommandKey selects PostActivate.
                            // commonReport is Run's first argument, and the parameter dictionary
                            // is empty.
                            actionSaveTest.TargetPaths = "$(CurrentApplication)/Commands/[0]/CommonCommands/CmdSaveAs";
                            actionSaveTest.CommandKey = "PostActivate";
                            actionSaveTest.Run(commonReport, commandArgs);
                        }
                        else
                        {
                            DaylightMessageBox.Show("This report belongs to a different project.\nIts name doesn't match the open project's name.", "Add Report", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                            
                        }

                        try
                        {
                            // Removes the whole extracted files folder whether or not the name
                            // matched, and a failed delete is ignored. Only this delete sits in a
                            // try, so an exception in an earlier step leaves the handler without
                            // reaching it.
                            System.IO.Directory.Delete(fileDirectory + @"\files", true);
                        }
                        catch (Exception)
                        {
                        }

                    }
                    // 이미 Report 파일이 있음
                    else
                    {
                        DaylightMessageBox.Show("This project already has that report.", "Add Report", MessageBoxButtons.OK, MessageBoxIcon.Information);
                    }

                    // Closes after both the integrated and the already-attached outcomes. The two
                    // warnings below leave the form open so the user can try again.
                    this.Close();
                }
                else
                {
                    DaylightMessageBox.Show("Choose the report's .zip file first.", "Add Report", MessageBoxButtons.OK, MessageBoxIcon.Warning);
                }
            }
            else
            {
                DaylightMessageBox.Show("Open the project first.\nA report can only be added to an open CoolSim project.", "Add Report", MessageBoxButtons.OK, MessageBoxIcon.Warning);
            }
        }

        protected static string replaceBadChars(string input)
        {
            StringBuilder sb = new StringBuilder(input);

            // Every listed character, spaces, dots and hyphens included, becomes an underscore.
            // The name check therefore needs the report HTML to carry the name in this same form.
            string[] badChars = new string[] { "%", " ", "&", "!", "`", "$", "*", "(", ")", "{", "}", "[", "]", "/", @"\", "|", ";", "'", "\"", "<", ">", "?", "+", "#", "=", ".", "-" };
            foreach (String s in badChars)
            {
                sb.Replace(s, "_");
            }

            return sb.ToString();
        }

        private void btnCancel_Click(object sender, EventArgs e)
        {
            this.Close();
        }

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }

        #region Component Designer generated code
        /// <summary>
        /// Initializes the control's components
        /// </summary>
        private void InitializeComponent()
        {
            this.openFileDialog1 = new System.Windows.Forms.OpenFileDialog();
            this.txtFilePath = new System.Windows.Forms.TextBox();
            this.btnBrowseFile = new System.Windows.Forms.Button();
            this.btnIntegrateReport = new System.Windows.Forms.Button();
            this.groupBox1 = new System.Windows.Forms.GroupBox();
            this.btnCancel = new System.Windows.Forms.Button();
            this.groupBox1.SuspendLayout();
            this.SuspendLayout();
            // 
            // openFileDialog1
            // 
            this.openFileDialog1.FileName = "openFileDialog1";
            this.openFileDialog1.Filter = "(*.zip)|*.zip";
            // 
            // txtFilePath
            // 
            this.txtFilePath.BackColor = System.Drawing.SystemColors.HighlightText;
            this.txtFilePath.Cursor = System.Windows.Forms.Cursors.IBeam;
            this.txtFilePath.Location = new System.Drawing.Point(8, 18);
            this.txtFilePath.Margin = new System.Windows.Forms.Padding(4);
            this.txtFilePath.Name = "txtFilePath";
            this.txtFilePath.ReadOnly = true;
            this.txtFilePath.Size = new System.Drawing.Size(289, 22);
            this.txtFilePath.TabIndex = 0;
            // 
            // btnBrowseFile
            // 
            this.btnBrowseFile.Location = new System.Drawing.Point(307, 17);
            this.btnBrowseFile.Margin = new System.Windows.Forms.Padding(4);
            this.btnBrowseFile.Name = "btnBrowseFile";
            this.btnBrowseFile.Size = new System.Drawing.Size(43, 28);
            this.btnBrowseFile.TabIndex = 1;
            this.btnBrowseFile.Text = "...";
            this.btnBrowseFile.UseVisualStyleBackColor = true;
            this.btnBrowseFile.Click += new System.EventHandler(this.btnBrowseFile_Click);
            // 
            // btnIntegrateReport
            // 
            this.btnIntegrateReport.Anchor = ((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Right));
            this.btnIntegrateReport.Location = new System.Drawing.Point(156, 60);
            this.btnIntegrateReport.Margin = new System.Windows.Forms.Padding(4);
            this.btnIntegrateReport.Name = "btnIntegrateReport";
            this.btnIntegrateReport.Size = new System.Drawing.Size(100, 28);
            this.btnIntegrateReport.TabIndex = 2;
            this.btnIntegrateReport.Text = "Integrate";
            this.btnIntegrateReport.UseVisualStyleBackColor = true;
            this.btnIntegrateReport.Click += new System.EventHandler(this.btnIntegrateReport_Click);
            // 
            // groupBox1
            // 
            this.groupBox1.Controls.Add(this.txtFilePath);
            this.groupBox1.Controls.Add(this.btnBrowseFile);
            this.groupBox1.Location = new System.Drawing.Point(7, -1);
            this.groupBox1.Margin = new System.Windows.Forms.Padding(4);
            this.groupBox1.Name = "groupBox1";
            this.groupBox1.Padding = new System.Windows.Forms.Padding(4);
            this.groupBox1.Size = new System.Drawing.Size(357, 53);
            this.groupBox1.TabIndex = 3;
            this.groupBox1.TabStop = false;
            // 
            // btnCancel
            // 
            this.btnCancel.Location = new System.Drawing.Point(264, 60);
            this.btnCancel.Margin = new System.Windows.Forms.Padding(4);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(100, 28);
            this.btnCancel.TabIndex = 4;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            this.btnCancel.Click += new System.EventHandler(this.btnCancel_Click);
            // 
            // IntegrateReportForm
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(8F, 16F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(371, 95);
            this.ControlBox = false;
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.groupBox1);
            this.Controls.Add(this.btnIntegrateReport);
            this.Margin = new System.Windows.Forms.Padding(4);
            this.Name = "IntegrateReportForm";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Integrate Report";
            this.groupBox1.ResumeLayout(false);
            this.groupBox1.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion
    }
}
