/*
 * Hosts an interactive console in a multiline text box that drives either a PSShell or a
 * PythonShell. The text is split at m_processedTo: everything before it is prompt and output, and
 * everything after it is the command being typed. TextChanged waits until that tail holds a
 * newline. SendCommand then passes it to the active shell, and ProcessOutput shows the shell's
 * Output data, in the separate outbox for PS or inline for Python. StartCmdLine writes a fresh
 * prompt and moves the boundary to the end, while the key and mouse handlers keep the caret from
 * editing text before the boundary.
 */
using System;
using System.ComponentModel;
using System.Drawing;
using System.IO;
using System.Windows.Forms;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.UserControls
{
    /// <summary>
    /// Summary description for ShellCtrl.
    /// </summary>
    public class ShellCtrl : System.Windows.Forms.UserControl
    {
        /// <summary>
        /// Starts true so TextChanged ignores everything until the first AppendTextToShell clears
        /// it; AppendTextToShell raises it around its own writes so program output is never taken
        /// for typed input.
        /// </summary>
        private bool m_suppressTextPush = true;
        private PythonShell m_pyshell;
        private PSShell     m_psshell;
        /// <summary>
        /// Moved forward by ProcessOutput and StartCmdLine, and pulled back by TextChanged when
        /// text before it is deleted.
        /// </summary>
        private int m_processedTo;               // Index where string processing was stopped
        /// <summary>
        /// Recomputed by refreshStatus on every key and mouse-up; KeyDown and KeyPress swallow
        /// input while it is false.
        /// </summary>
        private bool m_isEditable;              // Text can be typed in to the processedTo limit
        private bool m_isPSShellActive;
        private bool m_isPyShellActive;
        private TextBox m_outbox;
        /// <summary>
        /// Output stream of whichever shell was installed last; ProcessOutput reads its Data and
        /// UninstallPythonShell closes it.
        /// </summary>
        private ShellStream m_shellStream;
        private System.ComponentModel.IContainer components;


        private class ShellEdit : TextBox
        {
            public ShellEdit()
            {
                
            }
        }

        private ShellEdit m_shellEdit;

        public ShellCtrl()
        {
            this.InitializeComponent();
        }

        /// <summary>
        /// Sets the PS flag before StartCmdLine so GetSHID already builds the PS prompt. The start
        /// text goes both into the shell box and into outbox, which later receives each command and
        /// its output. m_processedTo is set to the start text's length before StartCmdLine moves it
        /// to the end.
        /// </summary>
        public PSShell InstallPSShell(TextBox outbox)
        {
            m_outbox = outbox;
            if (this.m_psshell == null)
                this.m_psshell = new PSShell();

            m_isPSShellActive = true;

            m_psshell.WriteStartString();
            string st = m_psshell.Output.Data ;
            m_processedTo = st.Length;
            this.AppendTextToShell(st);

            this.m_shellEdit.DeselectAll();
            this.m_shellEdit.SelectionStart = st.Length;

            this.m_isEditable = true;
            this.m_shellStream = m_psshell.Output;
            outbox.AppendText (st);
            this.StartCmdLine();
            return this.m_psshell;
        }

        /// <summary>
        /// Closes the PS output stream and drops the shell; a second call only clears the flag
        /// because of the null check.
        /// </summary>
        public void UninstallPSShell ()
        {
            if (this.m_psshell != null)
            {
                this.m_psshell.Output.Close();
                this.m_psshell = null;
            }

            m_isPSShellActive = false;
        }

        /// <summary>
        /// Same sequence as InstallPSShell but without an outbox, so output lands in the shell box
        /// itself. The Python flag is raised after StartCmdLine, which leaves the prompt unaffected
        /// since GetSHID only looks at the PS flag.
        /// </summary>
        public PythonShell InstallPythonShell()
        {
            if (this.m_pyshell == null)
                m_pyshell = new PythonShell(true);

            m_pyshell.WriteStartString();
            string st = m_pyshell.Output.Data ;
            m_processedTo = st.Length;
            this.AppendTextToShell(st);

            this.m_shellEdit.DeselectAll();
            this.m_shellEdit.SelectionStart = st.Length;

            this.m_isEditable = true;

            this.m_shellStream = m_pyshell.Output;

            this.StartCmdLine();
            m_isPyShellActive = true;
            return this.m_pyshell;
            
        }

        /// <summary>
        /// Closes m_shellStream, the stream of the shell installed last, which is not necessarily
        /// the Python one.
        /// </summary>
        public void UninstallPythonShell()
        {
            if (this.m_pyshell != null)
                this.m_pyshell = null;

            m_isPyShellActive = false;
            this.m_shellStream.Close ();
        }

        public PythonShell PythonShell
        {
            get 
            {
                return m_pyshell;
            }
        }

        public PSShell PSShell
        {
            get 
            {
                return this.m_psshell;
            }
        }

        /// <summary>
        /// m_processedTo is updated before Text is assigned, so the TextChanged raised by the
        /// assignment sees equal lengths and sends nothing.
        /// </summary>
        public void  ClearText()
        {
            String text = this.GetSHID();
            m_processedTo = text.Length;
            this.m_shellEdit.Text = text;
            this.m_shellEdit.DeselectAll();
            this.m_shellEdit.SelectionStart = text.Length;
        }

        /// <summary>
        /// Builds the prompt from the user name and the last folder of the current directory: for
        /// user dev in folder bin it is "PS dev@bin&gt; " with PS active and "dev@bin &gt;&gt;&gt;
        /// " otherwise.
        /// </summary>
        public string GetSHID() 
        {
            string folderName = new DirectoryInfo(Directory.GetCurrentDirectory()).Name;
            string userName = Environment.UserName;
            return string.Format("{0}{1}@{2}{3} ", new object[] { this.m_isPSShellActive ? "PS " : "", userName, folderName, this.m_isPSShellActive ? ">" : " >>>" });
        }

        private void refreshStatus ()
        {
            this.m_isEditable = (this.m_shellEdit.SelectionStart >= m_processedTo);
        }

        
        /// <summary>
        /// Three cases by text length against m_processedTo. Shorter means protected text was
        /// removed, so the boundary follows it down. Longer means typed input, which runs only once
        /// it holds a newline, i.e. after Enter. Equal does nothing. The command passed on includes
        /// its newline.
        /// </summary>
        private void m_shell_box_TextChanged(object sender, System.EventArgs e)
        {
            if (!m_suppressTextPush)
            {
                if (this.m_shellEdit.Text.Length < m_processedTo)
                {
                    this.m_processedTo = this.m_shellEdit.Text.Length;

                }
                else if (this.m_shellEdit.Text.Length > m_processedTo)
                {
                    String text = this.m_shellEdit.Text.Substring(m_processedTo);
                    if (text != null && text != "" && text.Contains (Environment.NewLine))
                    {
                       
                        this.SendCommand(text);
                        this.ProcessResult(text);
                        this.StartCmdLine();

                    }
                }
            }
        }

        /// <summary>
        /// AppendTextToShell suppresses TextChanged, so writing the prompt does not trigger a
        /// command; afterwards the caret and m_processedTo both sit at the end so the next typed
        /// character starts a new command.
        /// </summary>
        public void StartCmdLine()
        {
            this.AppendTextToShell (Environment.NewLine + GetSHID());
            
            this.m_shellEdit.SelectionStart = m_processedTo = this.m_shellEdit.Text.Length;
            this.m_shellEdit.ScrollToCaret();
        }

        public void ProcessResult(String cmd)
        {
            this.ProcessOutput(cmd);
        }

        public void AppendTextToShell(String text)
        {   
            // suppress the text push manually get the new command
            m_suppressTextPush = true;            
            this.m_shellEdit.AppendText (text);
            m_suppressTextPush = false;
        }

        /// <summary>
        /// Example with a two-character newline: the boundary at 20 and the command "ls" plus
        /// newline moves m_processedTo to 24. For Python, the output plus a newline is appended
        /// inline and counted as well. For PS, the prompt, command and output are copied to outbox
        /// and the shell box gets no output. StartCmdLine, called next, resets the boundary to the
        /// text end either way.
        /// </summary>
        public void ProcessOutput(String cmd)
        {
            string buffer = m_shellStream.Data + Environment.NewLine;

            this.m_processedTo += cmd.Length;
            if (this.m_isPSShellActive)
            {
                this.m_outbox.AppendText(GetSHID());
                this.m_outbox.AppendText(cmd);
                this.m_outbox.AppendText(buffer);
                
                this.m_outbox.SelectionStart = this.m_outbox.Text.Length;
                this.m_outbox.ScrollToCaret();
            }    
            else if (this.m_isPyShellActive)
            {
                this.m_processedTo += buffer.Length;
                this.AppendTextToShell(buffer);
            }
        }

        /// <summary>
        /// Does nothing when neither shell flag is set.
        /// </summary>
        public void SendCommand(string cmd)
        {
            if (this.m_isPSShellActive)
            { 
                this.m_psshell.SendCommand(cmd);
            }
            else if (this.m_isPyShellActive)
            {
                this.m_pyshell.ExecuteCode(cmd);
            } 
        }

        private void m_shell_box_MouseUp(object sender, System.Windows.Forms.MouseEventArgs e)
        {
            this.refreshStatus ();
        }

        /// <summary>
        /// Blocks character input while the caret sits inside the protected prompt and output
        /// region.
        /// </summary>
        private void m_shell_box_KeyPress(object sender, System.Windows.Forms.KeyPressEventArgs e)
        {
            this.refreshStatus ();
            if (!this.m_isEditable)
                e.Handled = true;
        }

        /// <summary>
        /// Arrow keys before the boundary are let through so the caret can still browse old output.
        /// Backspace and Left exactly at the boundary are swallowed so the prompt can't be deleted
        /// or entered. Enter pressed mid-command only moves the caret to the end without inserting
        /// a newline, so the command runs on a later Enter at the end.
        /// </summary>
        private void m_shell_box_KeyDown(object sender, System.Windows.Forms.KeyEventArgs e)
        {
            this.refreshStatus();
            if (this.m_shellEdit.SelectionStart < this.m_processedTo)
            {
                if (e.KeyCode == Keys.Right || e.KeyCode == Keys.Left || e.KeyCode == Keys.Up || e.KeyCode == Keys.Down)
                {
                    return;
                }                
            }
            if (!this.m_isEditable || ((e.KeyCode == Keys.Back || e.KeyCode == Keys.Left) && m_shellEdit.SelectionStart == m_processedTo))
            {
                e.Handled = true;
                e.SuppressKeyPress = true;
            }
            else if (e.KeyCode == Keys.Return)
            {
                if (this.m_shellEdit.SelectionStart < this.m_shellEdit.Text.Length)
                { 
                    this.m_shellEdit.SelectionStart = this.m_shellEdit.Text.Length;
                    this.m_shellEdit.SelectionLength = 0;
                    e.Handled = true;
                    e.SuppressKeyPress = true;
                }
            }
        }

        #region Windows Forms Stuff

        #region Component Designer generated code
		
        protected override void Dispose(bool disposing)
        {
            if(disposing) {
                if(components != null) {
                    components.Dispose();
                }
            }

            base.Dispose(disposing);
        }
		
        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            this.m_shellEdit = new ShellEdit();
            this.SuspendLayout();
            // 
            // m_shellEdit
            // 
            this.m_shellEdit.Anchor = ((AnchorStyles)((((AnchorStyles.Top | AnchorStyles.Bottom) | AnchorStyles.Left) | AnchorStyles.Right)));
            this.m_shellEdit.Font = new Font("Courier New", 8.25F, FontStyle.Regular, GraphicsUnit.Point, ((Byte)(0)));
            this.m_shellEdit.Location = new Point(3, 3);
            this.m_shellEdit.Multiline = true;
            this.m_shellEdit.Name = "m_shellEdit";
            this.m_shellEdit.ScrollBars = ScrollBars.Vertical;
            this.m_shellEdit.Size = new Size(224, 144);
            this.m_shellEdit.TabIndex = 0;
            this.m_shellEdit.TextChanged += new System.EventHandler(this.m_shell_box_TextChanged);
            this.m_shellEdit.KeyDown += new KeyEventHandler(this.m_shell_box_KeyDown);
            this.m_shellEdit.KeyPress += new KeyPressEventHandler(this.m_shell_box_KeyPress);
            this.m_shellEdit.MouseUp += new MouseEventHandler(this.m_shell_box_MouseUp);
            // 
            // ShellCtrl
            // 
            this.AutoScaleDimensions = new SizeF(6F, 13F);
            this.AutoScaleMode = AutoScaleMode.Font;
            this.Controls.Add(this.m_shellEdit);
            this.Name = "ShellCtrl";
            this.Size = new Size(230, 150);
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
        #endregion
    }
}
