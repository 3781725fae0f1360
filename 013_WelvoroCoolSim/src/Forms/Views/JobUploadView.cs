/*
 * Shows a dialog that reports where a run's connection check stands and lets the user send a full
 * solve, a post-processing run or a pre-simulation report request. The controller sends
 * "UpdateAndShowDialog" or "ReloadData" through HandleCommandEvent. Both store the JobData and
 * call loadComponents, which resets the countdowns, refills the slot grid, starts or stops the
 * one-second timer, sets the banner and lays the form out. Timer ticks count down the retry waits
 * and switch back to the connecting state when one reaches zero. The buttons raise "Solve", "Post"
 * or "PreSim" through FireViewPropertyChanged, and the hyperlink check box reads and writes a
 * BoolComm kept in the package's Remote.
 */
using System;
using System.Drawing;
using System.Collections.Generic;
using System.Windows.Forms;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.UtilityControls;
using Welvoro.CoolSim.Extensions;
using Welvoro.CoolSim.Forms.Controllers;
using DpiUnits = Welvoro.Comm.Gui.DpiUnits;

namespace Welvoro.CoolSim.Forms.Views
{
    // "Run Simulation": tell the user where their run stands — connecting,
    // ready, queued for a processor slot, or failed with the reason in words —
    // and let them choose full simulation or post-processing and, when
    // meshing, a mesh density.
    public class JobUploadView : ViewBase
    {
        /// <summary>
        /// These sizes are logical pixels at 96 DPI and pass through px before use.
        /// </summary>
        private const int Edge = 24;
        private const int ContentWidth = 392;
        private const int SectionGap = 16;
        private const int CaptionGap = 6;
        private const int RadioTextIndent = 18;
        private const int MaxSlotRows = 4;
        /// <summary>
        /// Seconds to wait before retrying after a connection error. Each tick of the one-second
        /// timer takes one off m_CRTimeCount.
        /// </summary>
        private const int ConnectionRetry = 10;
        /// <summary>
        /// Seconds to wait before checking again while every slot is busy, counted down in
        /// m_SFTimeCount.
        /// </summary>
        private const int SlotsRetry = 60;
        /// <summary>
        /// Once connecting has lasted this many seconds, the banner detail adds how long it has
        /// waited.
        /// </summary>
        private const int SlowAfter = 5;

        /// <summary>
        /// Set by reloadData from the "ViewData" entry. It is null until data arrives, which
        /// showStatus and timer_Tick check for.
        /// </summary>
        private JobUploadingManager.JobData m_viewData;
        private int m_CRTimeCount = ConnectionRetry;
        private int m_SFTimeCount = SlotsRetry;
        /// <summary>
        /// Seconds spent in the connecting state. Only timer_Tick advances it.
        /// </summary>
        private int m_waited;
        /// <summary>
        /// While true, the banner shows "Connecting…" whatever AunthStatus says. timer_Tick sets it
        /// true again when a countdown runs out.
        /// </summary>
        private bool m_isConnecting = true;
        /// <summary>
        /// Only the first loadComponents starts in the connecting state. Later loads take the
        /// banner from the data's status.
        /// </summary>
        private bool m_isFirstTime = true;
        /// <summary>
        /// The mesh radio buttons are seeded from the model once per view instance.
        /// </summary>
        private bool m_meshLoaded;
        /// <summary>
        /// Raised while code sets the check box, so checkBoxHyperlink_CheckedChanged does not write
        /// the value back to the setting.
        /// </summary>
        private bool m_syncing;

        public static bool isEnergyJob = false;

        private System.ComponentModel.IContainer components;
        private Timer timer;
        private Label jobTitle;
        private Label cpvLabel;
        private StatusBanner banner;
        private Label slotsCaption;
        private DataGridView dataView;
        private Panel slotsFrame;
        private Label jobTypeCaption;
        private Panel jobTypePanel;
        private RadioButton radioButtonSolve;
        private Label solveNote;
        private RadioButton radioButtonPost;
        private Label postNote;
        private Panel meshPanel;
        private Label meshCaption;
        private RadioButton rbCoarse;
        private RadioButton rbMedium;
        private RadioButton rbFine;
        private Label meshNote;
        private Label reportCaption;
        private CheckBox checkBoxHyperlink;
        private DialogFooter footer;
        private Button buttonPreSim;
        private Button buttonRun;
        private Button buttonClose;

        public JobUploadView(ICommContext context)
            : base(context)
        {
            InitializeComponent();
        }

        /// <summary>
        /// Unknown command names are ignored. Exceptions, including the ones reloadData wraps, go
        /// to the application's "Messages" library and are not rethrown.
        /// </summary>
        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            try
            {
                switch (args.CommandName)
                {
                    case "UpdateAndShowDialog":
                        updateAndShowDialog(args.Data);
                        break;
                    case "ReloadData":
                        reloadData(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                MessageLibrary messages = (MessageLibrary)((CoolSimApplication)args.Context.CurrentApplication)["Messages"];
                messages.AddException(ex, args.Context);
            }
        }

        // The mesh chosen in this dialog.
        private string selectedMesh()
        {
            // The three buttons share meshPanel, so at most one is checked. With none checked the
            // result is still "Coarse".
            if (rbFine.Checked) return "Fine";
            if (rbMedium.Checked) return "Medium";
            return "Coarse";
        }

        // Any other mesh falls back to Coarse.
        private static string knownMesh(string mesh)
        {
            // The comparison is ordinal and case-sensitive: "fine" or null both give "Coarse".
            if (mesh == "Medium" || mesh == "Fine") return mesh;
            return "Coarse";
        }

        private void fireSolve()
        {
            Visible = false;

            // Solve sends only the mesh the user picked in the dialog.
            Dictionary<string, object> data = new Dictionary<string, object>()
            {
                {"MeshDensity", selectedMesh()}
            };

            CommandEventArgs args = CreateCommandEventArgs("Solve", data);

            FireViewPropertyChanged(this, args);

            Close();
        }

        private void firePost()
        {
            Visible = false;

            // Post sends the model's own mesh, not the dialog's, because the mesh panel is hidden
            // while Post is chosen. A null m_viewData gives "Coarse".
            Dictionary<string, object> data = new Dictionary<string, object>()
            {
                {"JobType", "Post"},
                {"MeshDensity", knownMesh(m_viewData?.MeshDensity)}
            };

            CommandEventArgs args = CreateCommandEventArgs("Post", data);

            FireViewPropertyChanged(this, args);

            Close();
        }

        private void firePreSim()
        {
            // Unlike Solve and Post, PreSim leaves the dialog open.
            CommandEventArgs args = CreateCommandEventArgs("PreSim", new Dictionary<string, object>());

            FireViewPropertyChanged(this, args);
        }

        // The hyperlink checkbox persists per package, so its true default is
        // only on first use.
        private BoolComm hyperlinkSetting()
        {
            CoolSimPackage package = (CoolSimPackage)Context.CurrentPackage;
            BoolComm comm = (BoolComm)package.Remote.GetChildByName("Store Hyperlink Files");
            // When the setting is missing, it is created with value true and added to
            // package.Remote, so later calls find it by name.
            if (comm == null)
            {
                comm = new BoolComm(true);
                comm.Name = "Store Hyperlink Files";
                package.Remote.Add(comm);
            }
            return comm;
        }

        private void updateAndShowDialog(Dictionary<string, object> data)
        {
            BoolComm hyperlink = hyperlinkSetting();

            // The guard keeps the CheckedChanged handler from storing the value it is only being
            // loaded with.
            m_syncing = true;
            checkBoxHyperlink.Checked = hyperlink.Value;
            m_syncing = false;

            reloadData(data);

            Show();
        }

        private void reloadData(Dictionary<string, object> data)
        {
            try
            {
                // A wrong type gives null through "as", and loadComponents then fails reading
                // JobTitle. That error, like a missing key, is rethrown as "Invalid Input Data."
                // with the original message.
                m_viewData = data["ViewData"] as JobUploadingManager.JobData;
                loadComponents();
            }
            catch (Exception ex)
            {
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        private void loadComponents()
        {
            bool firstTime = m_isFirstTime;
            m_isFirstTime = false;
            // On the first call this makes the dialog show "Connecting…". Every load restarts the
            // 10 s and 60 s countdowns and the waited count.
            m_isConnecting = firstTime;
            m_CRTimeCount = ConnectionRetry;
            m_SFTimeCount = SlotsRetry;
            m_waited = 0;

            jobTitle.Text = m_viewData.JobTitle;
            // For example, CPV 3 gives "On, 3 variations", 1 gives "On, 1 variation", and 0 or
            // less gives "Off".
            cpvLabel.Text = "CRAC Parameter Variation: "
                + (m_viewData.CPV > 0 ? "On, " + plural(m_viewData.CPV, "variation") : "Off");

            // Only on the way in: a retry keeps whatever the user has chosen,
            // and the model's own default is what seeds a new open.
            if (!m_meshLoaded)
            {
                m_meshLoaded = true;
                string mesh = knownMesh(m_viewData.MeshDensity);
                rbCoarse.Checked = mesh == "Coarse";
                rbMedium.Checked = mesh == "Medium";
                rbFine.Checked = mesh == "Fine";
            }

            fillSlots();

            JobUploadingManager.RSFStatus status = m_viewData.AunthStatus;
            // The timer runs while connecting, to count waited seconds, and during the two
            // statuses that retry by themselves. Any other status stops it and leaves the banner
            // fixed.
            if (m_isConnecting || status == JobUploadingManager.RSFStatus.ConnectionError
                || status == JobUploadingManager.RSFStatus.SlotsFull)
                timer.Start();
            else
                timer.Stop();

            showStatus();
            layoutContent();
        }

        private void fillSlots()
        {
            // The grid is rebuilt on every load, with slots numbered from 1 in list order.
            dataView.Rows.Clear();
            dataView.RowTemplate.Height = DpiUnits.Px(this, 24);

            int slot = 1;
            foreach (CBPair<string, string> pair in m_viewData.Status)
            {
                // Columns are Slot, Processors and Status, filled from the counter, First and
                // Second.
                int row = dataView.Rows.Add(slot.ToString(), pair.First, pair.Second);
                DataGridViewCell status = dataView.Rows[row].Cells[2];
                // Available slots show in the success color, running ones in
                // the warning color.
                if (pair.Second == "Available")
                {
                    status.Style.ForeColor = DaylightTheme.Success;
                    status.Style.SelectionForeColor = DaylightTheme.Success;
                }
                else if (pair.Second == "Running")
                {
                    status.Style.ForeColor = DaylightTheme.Warning;
                    status.Style.SelectionForeColor = DaylightTheme.Warning;
                }
                slot++;
            }
            // This clears the row highlight that Add can leave on the first row.
            dataView.ClearSelection();
        }

        private static string plural(int count, string noun)
        {
            // For example, 1 gives "1 second", and 0 or 2 give "0 seconds" or "2 seconds".
            return count + " " + noun + (count == 1 ? "" : "s");
        }

        /// <summary>
        /// For example, 2 "Available" entries out of 3 give "2 of 3 processor slots are free.". An
        /// empty list, or one busy slot, falls back to the model's Message.
        /// </summary>
        private string freeSlots()
        {
            int free = 0;
            foreach (CBPair<string, string> pair in m_viewData.Status)
                if (pair.Second == "Available") free++;
            int total = m_viewData.Status.Count;

            if (total == 0) return m_viewData.Message;
            if (total == 1)
                return free == 1 ? "Your processor slot is free." : m_viewData.Message;
            return free + " of " + total + " processor slots are free.";
        }

        private void showStatus()
        {
            if (m_viewData == null) return;

            // A null message becomes empty so the concatenations below still make text.
            string message = m_viewData.Message ?? "";
            bool ready = false;

            if (m_isConnecting)
            {
                string detail = "Checking your subscription and free processor slots.";
                // For example, m_waited 5 adds "Still waiting after 5 seconds.".
                if (m_waited >= SlowAfter)
                    detail += " Still waiting after " + plural(m_waited, "second") + ".";
                banner.Set(MessageIcon.Info, true, "Connecting to the CoolSim Simulation Facility…", detail);
            }
            else
            {
                switch (m_viewData.AunthStatus)
                {
                    case JobUploadingManager.RSFStatus.Success:
                        ready = true;
                        banner.Set(MessageIcon.Success, false, "Ready to run", freeSlots());
                        break;
                    case JobUploadingManager.RSFStatus.ConnectionError:
                        banner.Set(MessageIcon.Warning, false,
                            "Can't reach the CoolSim Simulation Facility",
                            message + " Trying again in " + plural(m_CRTimeCount, "second") + ".");
                        break;
                    case JobUploadingManager.RSFStatus.SlotsFull:
                        banner.Set(MessageIcon.Warning, false,
                            "All your processor slots are busy",
                            message + " Checking again in " + plural(m_SFTimeCount, "second") + ".");
                        break;
                    case JobUploadingManager.RSFStatus.UsernamePasswordEmpty:
                        banner.Set(MessageIcon.Error, false, "You're not signed in", message);
                        break;
                    case JobUploadingManager.RSFStatus.WrongUsernamePassword:
                        banner.Set(MessageIcon.Error, false, "Your user name and password weren't accepted", message);
                        break;
                    case JobUploadingManager.RSFStatus.NoSubscription:
                        banner.Set(MessageIcon.Error, false, "Your subscription has expired", message);
                        break;
                    case JobUploadingManager.RSFStatus.CommunicationError:
                        banner.Set(MessageIcon.Error, false,
                            "The CoolSim Simulation Facility didn't answer", message);
                        break;
                    default:
                        string headline, detail;
                        // For any other status, MessageView.Split divides the message into a
                        // headline and a detail. Trailing periods are trimmed from the headline,
                        // and an empty headline falls back to the generic text.
                        MessageView.Split(message, out headline, out detail);
                        headline = headline.TrimEnd('.');
                        banner.Set(MessageIcon.Error, false,
                            headline.Length > 0 ? headline : "The run can't be sent", detail);
                        break;
                }
            }

            // Post-processing can always run; a full simulation needs a
            // successful check.
            buttonRun.Enabled = radioButtonPost.Checked || ready;
        }

        private void timer_Tick(object sender, EventArgs e)
        {
            // The timer ticks once a second. Connecting counts waited seconds, and the two retry
            // states count down.
            if (m_viewData == null) return;

            if (m_isConnecting) m_waited++;
            else if (m_viewData.AunthStatus == JobUploadingManager.RSFStatus.ConnectionError)
            {
                // Starting from 10, the tenth tick reaches 0.
                if (--m_CRTimeCount <= 0)
                {
                    // Start over: the banner goes back to "Connecting…", and
                    // loadComponents restarts both countdowns.
                    m_isConnecting = true;
                    // Resetting this lets the "Still waiting" note restart from zero.
                    m_waited = 0;
                }
            }
            else if (m_viewData.AunthStatus == JobUploadingManager.RSFStatus.SlotsFull)
            {
                if (--m_SFTimeCount <= 0)
                {
                    m_isConnecting = true;
                    m_waited = 0;
                }
            }

            // Lay out again only when the banner's height changes.
            int height = banner.Height;
            showStatus();
            if (banner.PreferredHeight(banner.Width) != height) layoutContent();
        }

        private void jobType_CheckedChanged(object sender, EventArgs e)
        {
            // CheckedChanged fires for both the button losing its check and the one gaining it.
            // Acting only on the checked one avoids doing the work twice.
            if (!((RadioButton)sender).Checked) return;

            // showStatus recomputes whether Run is enabled, and layoutContent shows or hides the
            // mesh panel and the PreSim button.
            showStatus();
            layoutContent();
        }

        private void buttonRun_Click(object sender, EventArgs e)
        {
            if (radioButtonPost.Checked) firePost();
            else fireSolve();
        }

        private void buttonPreSim_Click(object sender, EventArgs e)
        {
            firePreSim();
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            Close();
        }

        private void checkBoxHyperlink_CheckedChanged(object sender, EventArgs e)
        {
            if (m_syncing) return;
            // The write goes straight to the stored BoolComm, so the choice persists with the
            // package.
            hyperlinkSetting().Value = checkBoxHyperlink.Checked;
        }

        private void dataView_SelectionChanged(object sender, EventArgs e)
        {
            // Clearing on every change keeps the grid from ever showing a selected row.
            dataView.ClearSelection();
        }

        /// <summary>
        /// Converts a logical size to device pixels for this form's DPI.
        /// </summary>
        private int px(int logical) { return DpiUnits.Px(this, logical); }

        // Places a control at its preferred size, or across the given width, and returns the y
        // below it. Mono measures a radio button or check box narrower than it draws its text,
        // which then wraps out of sight, so those on a line of their own take the whole width.
        private static int placeLine(Control control, int x, int y, int width = 0)
        {
            // Size.Empty asks for the unconstrained size.
            Size preferred = control.GetPreferredSize(Size.Empty);
            control.SetBounds(x, y, width > 0 ? width : preferred.Width, preferred.Height);
            return y + preferred.Height;
        }

        private static int placeWrapped(Label label, int x, int y, int width)
        {
            // The height is measured for the fixed width, so the label's text wraps within it.
            int height = label.GetPreferredSize(new Size(width, 0)).Height;
            label.SetBounds(x, y, width, height);
            return y + height;
        }

        /// <summary>
        /// Stacks the sections top to bottom, with y always the next free line. Controls inside a
        /// panel are placed from the panel's own origin, and the panel is then sized to the final
        /// panelY. Hidden sections take no space.
        /// </summary>
        private void layoutContent()
        {
            int margin = px(Edge);
            int width = px(ContentWidth);
            int gap = px(SectionGap);
            int itemGap = px(CaptionGap);
            int indent = px(RadioTextIndent);

            SuspendLayout();

            int y = margin;
            jobTitle.SetBounds(margin, y, width, jobTitle.PreferredHeight);
            y = jobTitle.Bottom + px(2);
            y = placeWrapped(cpvLabel, margin, y, width) + gap;

            banner.SetBounds(margin, y, width, banner.PreferredHeight(width));
            y = banner.Bottom + gap;

            bool showSlots = dataView.Rows.Count > 0;
            slotsCaption.Visible = showSlots;
            slotsFrame.Visible = showSlots;
            if (showSlots)
            {
                y = placeLine(slotsCaption, margin, y) + itemGap;
                // The frame is at most four rows tall, and further slots scroll. For example, 6
                // slots give header + 4 × row height + 2.
                int rows = Math.Min(dataView.Rows.Count, 4);
                dataView.ColumnHeadersHeight = px(26);
                slotsFrame.SetBounds(margin, y, width,
                    dataView.ColumnHeadersHeight + rows * dataView.RowTemplate.Height + 2);
                y = slotsFrame.Bottom + gap;
            }

            // What to run, then — only when the job meshes — what mesh to build
            // it on.
            y = placeLine(jobTypeCaption, margin, y) + itemGap;

            int panelY = placeLine(radioButtonSolve, 0, 0, width);
            panelY = placeWrapped(solveNote, indent, panelY, width - indent) + px(10);
            panelY = placeLine(radioButtonPost, 0, panelY, width);
            panelY = placeWrapped(postNote, indent, panelY, width - indent);
            jobTypePanel.SetBounds(margin, y, width, panelY);
            y = jobTypePanel.Bottom + gap;

            // The mesh choice and the pre-simulation report appear only for a full simulation.
            bool meshed = !radioButtonPost.Checked;
            meshPanel.Visible = meshed;
            buttonPreSim.Visible = meshed;
            if (meshed)
            {
                panelY = placeLine(meshCaption, 0, 0) + itemGap;
                placeLine(rbCoarse, 0, panelY);
                placeLine(rbMedium, rbCoarse.Right + px(20), panelY);
                panelY = placeLine(rbFine, rbMedium.Right + px(20), panelY) + px(4);
                panelY = placeWrapped(meshNote, 0, panelY, width);
                meshPanel.SetBounds(margin, y, width, panelY);
                y = meshPanel.Bottom + gap;
            }

            y = placeLine(reportCaption, margin, y) + itemGap;
            y = placeLine(checkBoxHyperlink, margin, y, width) + margin;

            // Width is the content plus both margins. Height is the last y plus the footer.
            ClientSize = new Size(width + 2 * margin, y + footer.Height);
            ResumeLayout(true);
            Invalidate(true);
        }

        private void JobUploadView_Load(object sender, EventArgs e)
        {
            // Selected cells keep the grid's own background.
            DataGridViewCellStyle style = dataView.DefaultCellStyle;
            // An empty BackColor means none was set, so Surface is used for the selection
            // background instead.
            style.SelectionBackColor = style.BackColor.IsEmpty ? DaylightTheme.Surface : style.BackColor;
            style.SelectionForeColor = DaylightTheme.Ink;

            layoutContent();
        }

        protected override void Dispose(bool disposing)
        {
            // components owns the timer, so disposing the form disposes the timer too.
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private static Label caption(string text)
        {
            // Captions use the theme's strong font, with size left to the layout.
            return new Label { AutoSize = false, Text = text, Font = DaylightTheme.Strong };
        }

        private static Label note(string text)
        {
            // Notes use the secondary ink color, with size left to the layout.
            return new Label { AutoSize = false, Text = text, ForeColor = DaylightTheme.InkSecondary };
        }

        private static RadioButton radio(string text, int tab)
        {
            // AutoSize is off because layoutContent sets every bound.
            return new RadioButton { AutoSize = false, Text = text, TabIndex = tab, UseVisualStyleBackColor = false };
        }

        /// <summary>
        /// Builds every control in code but leaves their bounds to layoutContent, so the 440×480
        /// client size only holds until the first layout. The timer ticks every 1000 ms and stops
        /// when the form closes. Run starts disabled until showStatus enables it. The Solve and
        /// Coarse buttons start checked.
        /// </summary>
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.SuspendLayout();

            this.AutoScaleDimensions = new System.Drawing.SizeF(96F, 96F);
            this.AutoScaleMode = AutoScaleMode.Dpi;
            this.Font = DaylightTheme.Body;
            this.BackColor = DaylightTheme.Surface;
            this.Text = "Run Simulation";
            this.Name = "JobUploadView";
            FormBorderStyle = FormBorderStyle.FixedDialog;
            MaximizeBox = false;
            MinimizeBox = false;
            ShowIcon = false;
            ShowInTaskbar = false;
            StartPosition = FormStartPosition.CenterParent;

            timer = new Timer(this.components) { Interval = 1000 };
            timer.Tick += new EventHandler(timer_Tick);

            jobTitle = new Label
            {
                AutoSize = false, AutoEllipsis = true,
                Font = DaylightTheme.Title, UseMnemonic = false
            };

            cpvLabel = note("");

            banner = new StatusBanner();

            slotsCaption = caption("Your processor slots");

            dataView = new DataGridView
            {
                ReadOnly = true, AllowUserToAddRows = false, AllowUserToDeleteRows = false,
                AllowUserToResizeRows = false, AllowUserToResizeColumns = false,
                AllowUserToOrderColumns = false, RowHeadersVisible = false,
                MultiSelect = false, SelectionMode = DataGridViewSelectionMode.FullRowSelect,
                ColumnHeadersHeightSizeMode = DataGridViewColumnHeadersHeightSizeMode.DisableResizing,
                AutoSizeColumnsMode = DataGridViewAutoSizeColumnsMode.Fill,
                CellBorderStyle = DataGridViewCellBorderStyle.SingleHorizontal,
                BorderStyle = BorderStyle.None, Dock = DockStyle.Fill,
                ScrollBars = ScrollBars.Vertical,
                TabStop = false
            };
            dataView.Columns.Add(new DataGridViewTextBoxColumn
            {
                HeaderText = "Slot", FillWeight = 20, SortMode = DataGridViewColumnSortMode.NotSortable
            });
            dataView.Columns.Add(new DataGridViewTextBoxColumn
            {
                HeaderText = "Processors", FillWeight = 40, SortMode = DataGridViewColumnSortMode.NotSortable
            });
            dataView.Columns.Add(new DataGridViewTextBoxColumn
            {
                HeaderText = "Status", FillWeight = 40, SortMode = DataGridViewColumnSortMode.NotSortable
            });
            dataView.SelectionChanged += new System.EventHandler(dataView_SelectionChanged);

            slotsFrame = new Panel { BackColor = DaylightTheme.Border, Padding = new Padding(1), TabStop = false };
            slotsFrame.Controls.Add(dataView);

            jobTypeCaption = caption("What to run");

            jobTypePanel = new Panel { TabIndex = 0 };
            radioButtonSolve = radio("Full simulation", 0);
            radioButtonSolve.Checked = true;
            solveNote = note("Mesh and solve the model, then build the report.");
            radioButtonPost = radio("Post-processing only", 1);
            postNote = note("Rebuild the report from the last run's solution. Use this after changing only Plot Setup or report settings.");
            radioButtonSolve.CheckedChanged += new EventHandler(jobType_CheckedChanged);
            radioButtonPost.CheckedChanged += new EventHandler(jobType_CheckedChanged);
            jobTypePanel.Controls.AddRange(new Control[]
            {
                radioButtonSolve, solveNote, radioButtonPost, postNote
            });

            meshPanel = new Panel { TabIndex = 1 };
            meshCaption = caption("Mesh density");
            rbCoarse = radio("Coarse", 0);
            rbMedium = radio("Medium", 1);
            rbFine = radio("Fine", 2);
            rbCoarse.Checked = true;
            meshNote = note("Finer meshes resolve more detail and take longer to run.");
            meshPanel.Controls.AddRange(new Control[]
            {
                meshCaption, rbCoarse, rbMedium, rbFine, meshNote
            });

            reportCaption = caption("Report");
            checkBoxHyperlink = new CheckBox
            {
                AutoSize = false, Text = "Publish the report online and email me a link",
                TabIndex = 2, UseVisualStyleBackColor = false
            };
            checkBoxHyperlink.CheckedChanged += new EventHandler(checkBoxHyperlink_CheckedChanged);

            footer = new DialogFooter { TabIndex = 3 };

            buttonPreSim = new Button { Text = "Pre-Simulation Report", UseVisualStyleBackColor = false };
            DialogFooter.StyleButton(buttonPreSim);
            buttonPreSim.Click += new EventHandler(buttonPreSim_Click);
            footer.SetLeft(buttonPreSim);

            buttonRun = new Button { Text = "Run", UseVisualStyleBackColor = false };
            buttonRun.Click += new EventHandler(buttonRun_Click);

            buttonClose = new Button { Text = "Cancel", UseVisualStyleBackColor = false };
            buttonClose.Click += new EventHandler(buttonClose_Click);

            footer.Add(buttonRun);
            footer.Add(buttonClose);
            footer.Arrange(new Button[] { buttonRun, buttonClose }, this);

            buttonRun.Enabled = false;

            this.Controls.AddRange(new Control[]
            {
                jobTitle, cpvLabel, banner, slotsCaption, slotsFrame,
                jobTypeCaption, jobTypePanel, meshPanel,
                reportCaption, checkBoxHyperlink, footer
            });
            Load += new EventHandler(JobUploadView_Load);
            FormClosed += (object _, FormClosedEventArgs __) => timer.Stop();

            ClientSize = new System.Drawing.Size(440, 480);
            this.ResumeLayout(false);
        }
    }
}
