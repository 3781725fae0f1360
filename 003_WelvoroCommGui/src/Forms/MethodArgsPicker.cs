/*
 * Builds a dialog where the user enters the arguments for one named method of a comm object, then
 * reads them back as typed values. SetMethod asks CommFactory for the method's argument types,
 * names and return type. AddArgument picks an input control for each argument and records it in
 * m_controls and m_controlTypes. GetArgs walks those controls in order and has GetArg turn typed
 * text, or an object chosen in a browser dialog and kept in a label's Tag, into a value.
 * ContextMap is read both when building context-typed argument rows and when converting them, so
 * it must be set before SetMethod.
 */
using System;
using System.Collections.Generic;
using System.Drawing;
using System.Linq;
using System.Windows.Forms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Forms
{
    public partial class MethodArgsPicker : Form
    {
        /// <summary>
        /// Holds one input control per argument, in the order CommFactory listed them, so GetArgs
        /// returns values in that same order.
        /// </summary>
        private List<Control> m_controls;
        /// <summary>
        /// Maps each registered input control to its argument's declared type; for composite rows
        /// the key is the FlowLayoutPanel, not its children.
        /// </summary>
        private Dictionary<Control, Type> m_controlTypes;
        private Dictionary<String, Context.ICommContext> m_contextMap;
        /// <summary>
        /// Stays null unless the return type is a comm, and GetReturnTypeIndex depends on that.
        /// </summary>
        private ComboBox m_returnTypeCntrl; 

        public Dictionary<String, Context.ICommContext> ContextMap
        {
            get { return m_contextMap; }
            set { m_contextMap = value; }
        }

        public TableLayoutPanel ArgsPanel
        {
            get { return m_methodTable; }
        }

        public Int32 RowCount
        {
            get { return m_methodTable.RowCount; }
        }

        public Int32 ColumnCount
        {
            get { return m_methodTable.ColumnCount; }
        }

        public MethodArgsPicker()
        {
            InitializeComponent();

            m_controls = new List<Control>();
            m_controlTypes = new Dictionary<Control, Type>();
        }

        /// <summary>
        /// Fills the dialog for one method: a row per argument, then the return-value area; it is
        /// meant to be called once per dialog instance.
        /// </summary>
        public void SetMethod(ICommBase comm, string methodName)
        {
            m_methodArgsGroup.Text = methodName;
            m_targetLabel.Text = "Target Object: " + comm;

            List<CBPair<Type, string>> types = CommFactory.GetAvailableMethodArgsForComm(comm, methodName);

            // The "No Args" pair goes through AddRow only, not AddArgument, so m_controls stays
            // empty and GetArgs returns an empty list.
            if (types.Count == 0)
            {
                // This method has no args, display "No Args" label/textbox pair
                string label = "No Args";
                Label cntrlLabel = new Label();
                cntrlLabel.Text = label;
                Label cntrlText = new Label();
                AddRow(cntrlLabel, cntrlText);
            }
            else
            {
                foreach (var pair in types)
                {
                    AddArgument(pair.First, pair.Second);
                }
            }

            CBPair<Type, string> returnArg = CommFactory.GetReturnArgForComm(comm, methodName);
            AddReturnValue(returnArg.First, returnArg.Second);
        }

        public void AddColumn(ColumnStyle style)
        {
            m_methodTable.ColumnCount++;
            m_methodTable.ColumnStyles.Add(style);
        }

        public void AddControl(Control control, int row, int col)
        {
            m_methodTable.Controls.Add(control, col, row);
        }

        /// <summary>
        /// Default row height is 35 pixels, or 75 for a multiline TextBox.
        /// </summary>
        public void AddRow(Control col1, Control col2)
        {
            float size = 35.0f;
            if (col2 is TextBox && ((TextBox) col2).Multiline)
                size = 75.0f;

            AddRow(col1, col2, SizeType.Absolute, size);
        }

        /// <summary>
        /// The table keeps one trailing 100% style as a filler: each call turns the current last
        /// style into the requested size, places the pair in columns 0 and 1 at row index RowCount,
        /// raises RowCount by one and appends a new 100% style. Starting from the designer's single
        /// row, the first call sets style 0 to Absolute 35, puts the controls at row 1, and leaves
        /// RowCount 2 with styles [Absolute 35, Percent 100].
        /// </summary>
        public void AddRow(Control col1, Control col2, SizeType sizeType, Single size)
        {
            var row = m_methodTable.RowCount;
            m_methodTable.RowStyles[row - 1] = new RowStyle(sizeType, size);
            m_methodTable.Controls.Add(col1, 0, row);
            m_methodTable.Controls.Add(col2, 1, row);
            m_methodTable.RowCount = row + 1;
            m_methodTable.RowStyles.Add(new RowStyle(SizeType.Percent, 100.0f));
        }

        public void AddReturnValue(Type type, string name)
        {
            // A null type and a type named "Void" both fall through to the plain "Void" label.
            if (type != null && type.Name != "Void")
            {
                var isComm = CommFactory.IsComm(type);
                var retvalInfo = String.Format("{0}   Is retval a Comm? {1}", type.Name, isComm ? "Yes" : "No");
                var retvalInfoText = new Label
                {
                    Text = retvalInfo,
                };
                m_returnLayout.Controls.Add(retvalInfoText);
                // The size is set after adding to the panel, so the label is exactly as wide as
                // its text rather than a default width that could cut it off.
                retvalInfoText.Size = retvalInfoText.PreferredSize;

                if (isComm)
                {
                    var retvalComboLabel = new Label{ Text = "Choose return type:" };
                    m_returnLayout.Controls.Add(retvalComboLabel);
                    retvalComboLabel.Size = retvalComboLabel.PreferredSize;

                    // The three items define the index GetReturnTypeIndex returns: 0 GUID
                    // reference, 1 string state, 2 object tree; index 0 is preselected.
                    m_returnTypeCntrl = new ComboBox();
                    m_returnTypeCntrl.Items.Add("Return a GUID reference(s)");
                    m_returnTypeCntrl.Items.Add("Return copy of string state(s)");
                    m_returnTypeCntrl.Items.Add("Return copy of object tree(s)");
                    m_returnTypeCntrl.DropDownStyle = ComboBoxStyle.DropDownList;
                    m_returnTypeCntrl.Width = 150;
                    m_returnTypeCntrl.SelectedIndex = 0;
                    m_returnTypeCntrl.Size = m_returnTypeCntrl.PreferredSize;
                    m_returnLayout.Controls.Add(m_returnTypeCntrl);
                }
            }
            else
            {
                m_returnLayout.Controls.Add(new Label
                {
                    Text = "Void",
                });
            }
        }

        /// <summary>
        /// Returns 0 when no return-type combo exists, the same value as the combo's default
        /// choice.
        /// </summary>
        public int GetReturnTypeIndex()
        {
            if (m_returnTypeCntrl != null)
                return m_returnTypeCntrl.SelectedIndex;
            return 0;
        }

        /// <summary>
        /// Chooses a control by argument type in this order: comm, context, Int32, Boolean, a name
        /// containing "filename", then a plain TextBox for everything else. The first matching
        /// branch wins, so an Int32 argument named "filename" still gets a NumericUpDown.
        /// </summary>
        public void AddArgument(Type type, string name)
        {
            string argLabel = name + " (" + type.Name + "):";
            var cntrlLabel = new Label();
            cntrlLabel.Text = argLabel;
            Control cntrl = null;

            if (CommFactory.IsComm(type))
            {
                // A comm argument is shown as a label plus Tree and List buttons; both buttons
                // hold the label in their Tag, and the chosen object is later stored in the
                // label's own Tag.
                var layout = new FlowLayoutPanel();
                var text = new Label{ Text = getNullDisplayStr() };
                layout.Controls.Add(text);
                text.Size = text.PreferredSize;

                var getTreeButton = new Button();
                getTreeButton.Text = "Tree";
                getTreeButton.Width = 50;
                getTreeButton.Click += new EventHandler(tree_button_Click);
                getTreeButton.Tag = text;
                layout.Controls.Add(getTreeButton);

                var getListButton = new Button();
                getListButton.Text = "List";
                getListButton.Width = 50;
                getListButton.Click += new EventHandler(list_button_Click);
                getListButton.Tag = text;
                layout.Controls.Add(getListButton);

                cntrl = layout;
            }
            else if (CommFactory.IsOfType(type, "ICommContext"))
            {
                var cb = new ComboBox();
                // ContextMap must be non-null here or enumerating Keys throws. With no entries,
                // "current" is added but not selected, so the combo's Text stays empty and GetArg
                // falls back to a new CommContext.
                foreach (var key in ContextMap.Keys)
                {
                    cb.Items.Add(key);
                }
                cb.DropDownStyle = ComboBoxStyle.DropDownList;
                if (cb.Items.Count > 0)
                    cb.SelectedItem = cb.Items[0];
                else
                    cb.Items.Add("current");
                cntrl = cb;
            }
            else if (type == typeof (Int32))
            {
                cntrl = new NumericUpDown();
            }
            else if (type == typeof(Boolean))
            {
                // Nothing is preselected, so unless the user picks a value the Text is empty and
                // GetArg returns null.
                cntrl = new ComboBox { Items = { "True", "False" }, DropDownStyle = ComboBoxStyle.DropDownList };
            }
            else if (name.Contains("filename"))
            {
                var layout = new FlowLayoutPanel();
                // The TextBox is the panel's first child, which is what GetArg reads back; it
                // starts with the placeholder text.
                var text = new TextBox { Anchor = AnchorStyles.Left | AnchorStyles.Right | AnchorStyles.Top, Text = getFileEmptyDisplayStr(), Width = 200 };
                layout.Controls.Add(text);

                var getFileButton = new Button();
                getFileButton.Anchor = AnchorStyles.Top | AnchorStyles.Right;
                getFileButton.Text = "...";
                getFileButton.Width = 50;
                getFileButton.Click += new EventHandler(file_button_Click);
                getFileButton.Tag = text;
                layout.Controls.Add(getFileButton);

                cntrl = layout;
            }
            else
            {
                cntrl = new TextBox();
            }

            // The anchor goes on the outer control, which for composite rows is the panel, so the
            // whole row stretches with the table.
            cntrl.Anchor = AnchorStyles.Top | AnchorStyles.Bottom | AnchorStyles.Left | AnchorStyles.Right;
            AddRow(cntrlLabel, cntrl);
            m_controls.Add(cntrl);
            m_controlTypes[cntrl] = type;
        }

        /// <summary>
        /// Looks up the control's declared type first, so passing a control that AddArgument never
        /// registered throws KeyNotFoundException.
        /// </summary>
        public object GetArg(Control control)
        {
            Type type = m_controlTypes[control];
            string enteredText = control.Text;

            // Composite rows are told apart by their first child: a Label means a comm argument
            // whose Tag holds the picked object (null until one is chosen); a TextBox means a file
            // name, returned as typed.
            if (control.GetType() == typeof (FlowLayoutPanel))
            {
                var firstChild = control.Controls[0];
                if (firstChild is Label)
                {
                    return ((Label) firstChild).Tag;
                }
                if (firstChild is TextBox)
                {
                    return ((TextBox)firstChild).Text;
                }
            }
            else
            {
                if (type == typeof (Context.ICommContext))
                {
                    // A context value is resolved by the selected key; with an unknown key the
                    // first entry is used, and with an empty map a fresh CommContext is returned.
                    if (ContextMap.ContainsKey(enteredText))
                        return ContextMap[enteredText];
                    if (ContextMap.Count > 0)
                        return ContextMap[ContextMap.Keys.First()];
                    return new Context.CommContext();
                }
                // An IReporter argument is not entered by the user; it comes from the first
                // context's CurrentReporter, provided ContextMap has entries.
                if (type == typeof(IReporter) && ContextMap.Count > 0)
                {
                    return ContextMap[ContextMap.Keys.First()].CurrentReporter;
                }
                // This check comes before the string case, so any non-string argument with empty
                // text becomes null, while an empty string argument still returns "".
                if (type != typeof(string) && string.IsNullOrEmpty(enteredText))
                {
                    return null;
                }
                if (type == typeof (string))
                {
                    return enteredText;
                }
                // Parse throws FormatException on text that is not a number; a NumericUpDown left
                // untouched shows "0" and yields 0.
                if (type == typeof (Int32))
                {
                    return Int32.Parse(enteredText);
                }
                if (type == typeof(Int64))
                {
                    return Int64.Parse(enteredText);
                }
                if (type == typeof(Double))
                {
                    return Double.Parse(enteredText);
                }
                if (type == typeof(float))
                {
                    return float.Parse(enteredText);
                }
                if (type == typeof(Boolean))
                {
                    return StringUtilities.ParseStringToBool(enteredText);
                }
            }
            // Types matched by none of the cases above get a bare new object().
            return new object();
        }

        public List<Object> GetArgs()
        {
            List<Object> args = new List<Object>();

            foreach (var control in m_controls)
            {
                args.Add(GetArg(control));
            }

            return args;
        }

        /// <summary>
        /// Opens a tree browser rooted at an "Application" node built from the current session
        /// context's children. If the label holds a real path rather than the placeholder, the
        /// first PathSearch hit is preselected; otherwise the application itself is. On OK the
        /// picked object goes into the label's Tag for GetArg and its ToString into the label's
        /// text.
        /// </summary>
        void tree_button_Click(object sender, EventArgs e)
        {
            var text = ((Label)((Button)sender).Tag).Text; // Hmmm - hack...
            var app = ApplicationManager.Instance.CurrentApplication;
            ICommBase comm = app;

            if (!string.IsNullOrEmpty(text) && text != getNullDisplayStr())
            {
                // use the app's context
                var results = app.PathSearch(text);

                if (results.Count > 0)
                {
                    comm = results[0];
                }
            }

            var pathBrowser = new PathBrowser();
            var roots = new List<ObjectItemInfo>();
            var info = new ObjectItemInfo
            {
                IsSelectable = false,
                ItemDescription = "Main Application Node",
                ItemImage = 0,
                ItemLabel = "Application",
                ItemPath = "/",
            };
            info.RecursivelyAddAllChildren(ApplicationManager.Instance.CurrentApplication.Session.CurrentContext);
            roots.Add(info);
            pathBrowser.Roots = roots;

            pathBrowser.SetSelectedComm(comm);
            if (pathBrowser.ShowDialog() == DialogResult.OK)
            {
                var tag = (Label)((Button)sender).Tag; // bad!
                tag.Tag = pathBrowser.GetSelectedComm();
                tag.Text = tag.Tag.ToString();
            }
        }

        void list_button_Click(object sender, EventArgs e)
        {
            var text = ((Label)((Button)sender).Tag).Text; // Hmmm - hack...
            // The button sits inside the FlowLayoutPanel registered in AddArgument, so its Parent
            // is the key that gives the argument's declared type.
            var type = m_controlTypes[((Button)sender).Parent]; // control is actually the parent panel
            var app = ApplicationManager.Instance.CurrentApplication;
            ICommBase comm = null;

            if (!string.IsNullOrEmpty(text) && text != getNullDisplayStr())
            {
                // use the app's context
                var results = app.PathSearch(text);

                if (results.Count > 0)
                {
                    comm = results[0];
                }
            }

            // Both branches gather the application's comm children and keep those whose runtime
            // type passes IsOfType against the declared type's name. For example, an argument
            // declared as some IGuidComm subtype lists only children whose type matches that name.
            if (CommFactory.IsOfType(type, "IGuidComm"))
            {
                SelectComm<Containers.IGuidComm> selector = new SelectComm<Containers.IGuidComm>();
                var roots = app.GetCommChildren<Containers.IGuidComm>(true); // use app context
                List<Containers.IGuidComm> items = new List<Containers.IGuidComm>();
                foreach (var root in roots)
                {
                    if (CommFactory.IsOfType(root.GetType(), type.Name))
                    {
                        items.Add(root);
                    }
                }
                selector.Items = items;
                if (selector.ShowDialog() == DialogResult.OK)
                {
                    // A null SelectedItem leaves the label and its Tag unchanged, so an earlier
                    // choice survives.
                    if (selector.SelectedItem != null)
                    {
                        var tag = (Label)((Button)sender).Tag;
                        tag.Tag = selector.SelectedItem;
                        tag.Text = tag.Tag.ToString();
                    }
                }
            }
            else
            {
                var selector = new SelectComm<ICommBase>();
                var roots = app.GetCommChildren<ICommBase>(true); 
                var items = new List<ICommBase>();
                selector.Items = roots;
                foreach (var root in roots)
                {
                    if (CommFactory.IsOfType(root.GetType(), type.Name))
                    {
                        items.Add(root);
                    }
                }
                selector.Items = items;
                if (selector.ShowDialog() == DialogResult.OK)
                {
                    if (selector.SelectedItem != null)
                    {
                        var tag = (Label)((Button)sender).Tag;
                        tag.Tag = selector.SelectedItem;
                        tag.Text = tag.Tag.ToString();
                    }
                }
            }
        }

        /// <summary>
        /// Picks a save dialog when the method name, lowercased, contains "save", "export" or
        /// "create", and an open dialog otherwise; "ExportTree" becomes "exporttree", which
        /// contains "export", so it gets a save dialog.
        /// </summary>
        void file_button_Click(object sender, EventArgs e)
        {
            var fileBox = (TextBox)((Button)sender).Tag;
            var currentFileName = fileBox.Text;
            var methodText = m_methodArgsGroup.Text.ToLower();

            if (methodText.Contains("save") || methodText.Contains("export") || methodText.Contains("create"))
            {
                var dialog = new SaveFileDialog();
                dialog.Filter = "Objects (*.xml)|*.xml";
                // The placeholder is not passed on as a file name, so the dialog starts empty
                // until a real path has been entered.
                if (currentFileName != getFileEmptyDisplayStr())
                {
                    // On Cancel the text box keeps its previous content.
                    dialog.FileName = currentFileName;
                }
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    fileBox.Text = dialog.FileName;
                }
            }
            else
            {
                var dialog = new OpenFileDialog();
                dialog.Filter = "Objects (*.xml)|*.xml";
                if (currentFileName != getFileEmptyDisplayStr())
                {
                    dialog.FileName = currentFileName;
                }
                if (dialog.ShowDialog() == DialogResult.OK)
                {
                    fileBox.Text = dialog.FileName;
                }
            }
        }

        private static string getNullDisplayStr()
        {
            return "<No Object Selected>               "; // Large empty string to make the label longer when empty
        }

        /// <summary>
        /// The click handlers and AddArgument compare against this exact string, trailing spaces
        /// included, to tell "nothing chosen" from a real path.
        /// </summary>
        private static string getFileEmptyDisplayStr()
        {
            return "<No File Chosen>                   ";
        }
    }
}
