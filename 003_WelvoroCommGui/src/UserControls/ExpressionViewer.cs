/*
 * A Windows Forms control that edits an expression tree. It keeps a root node and a current node,
 * draws the tree with an ExpressionPanel, and adds new nodes from menus. Setting Expression stores
 * the result of Duplicate, redraws, and selects the root. Clicking a link in the panel selects a
 * node and records the child position the next insert goes into. InsertExpression creates a node
 * from a type name, attaches it, redraws and selects it. The current node's kind decides which
 * text boxes and insert menus are enabled.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Windows.Forms;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Gui.Expressions;
using Welvoro.Comm.Base;


namespace Welvoro.Comm.Gui.UserControls
{
public class ExpressionViewer : System.Windows.Forms.UserControl
{
	public IExpressionBase Expression
	{
		get
		{
			return m_expression;
		}
		set
		{
			if (value != null)
			{
				// The stored root is what Duplicate returns, not the value passed in. Assigning
				// null does nothing, so the old tree and current node stay.
				m_expression = (IExpressionBase)value.Duplicate("MyExpression");
				expressionPanel1.Rebuild(m_expression);
				// Going through the CurrentExpression setter refreshes the edit boxes and menu
				// states for the new root.
				this.CurrentExpression = m_expression;
			}
		}
	}
	public IExpressionBase CurrentExpression
	{
		get
		{
			return m_current;
		}
		set
		{
			m_current = value;
			// The three checks are independent and a node may match more than one. Because the
			// object and parameter checks run after the value check, they overwrite "Value:" with
			// "Path:" when a node also implements IExpressionValue.
			bool isValue = m_current is IExpressionValue;
			bool isObject = m_current is SpecExpObjectValue;
			bool isParams = m_current is SpecExpParamValue;

			// A null current node gives three false flags, so all boxes are disabled and all
			// insert menus enabled.
			m_identityBox.Enabled = isValue;
			m_valueBox.Enabled = isValue;
			m_paramBox.Enabled = isParams;

			if (isValue)
			{
				// The boxes are filled only for value nodes. For other nodes they keep their
				// previous text while disabled.
				m_identityBox.Text = ((IExpressionValue)m_current).Identifier;
				m_valueBox.Text = ((IExpressionValue)m_current).Value;
				m_valueLbl.Text = "Value:";
			}
			if (isObject)
			{
				m_valueLbl.Text = "Path:";
			}

			if (isParams)
			{
				m_valueLbl.Text = "Path:";
				m_paramBox.Text = ((SpecExpParamValue)m_current).ParameterName;
			}

			// InsertExpression casts the current node to IContainerComm and adds the new node to
			// it. The insert menus are therefore disabled while a value node is current.
			this.insertOpToolStripMenuItem.Enabled = !isValue;
			this.insertValueNodeToolStripMenuItem.Enabled = !isValue;
			this.insertSpecdValueNodeToolStripMenuItem.Enabled = !isValue;
			this.insertSpecTestToolStripMenuItem.Enabled = !isValue;

		}
	}

	/// <summary>
	/// Root of the tree being edited. It is null until Expression is set or the first insert runs.
	/// </summary>
	IExpressionBase m_expression;
	/// <summary>
	/// The node that the edit boxes show and that new nodes are added under.
	/// </summary>
	IExpressionBase m_current;
	/// <summary>
	/// Child position key passed to Add on the current node. It is replaced on every panel link
	/// click.
	/// </summary>
	string m_selectedPos;

	public ExpressionViewer()
	{

		//
		// The InitializeComponent() call is required for Windows Forms designer support.
		//
		InitializeComponent();

		// Without this default, an insert made before any panel click would have no position.
		m_selectedPos = "Left";
	}

	/// <summary>
	/// The menu handlers pass fixed names. An unknown name falls through to a plain
	/// ExpressionValue, the same node type that "Value" creates.
	/// </summary>
	public void InsertExpression(string type)
	{

		IExpressionBase newExp = null;

		switch (type)
		{
			case "Value":
				newExp = new ExpressionValue();
				break;
			case "And":
				newExp = new ExpressionAnd();
				break;
			case "Or":
				newExp = new ExpressionOr();
				break;
			case "Equal":
				newExp = new ExpressionEqual();
				break;
			case "NotEqual":
				newExp = new ExpressionNotEqual();
				break;
			case "GreaterThan":
				newExp = new ExpressionGreaterThan();
				break;
			case "LessThan":
				newExp = new ExpressionLessThan();
				break;
			case "GreaterOrEqual":
				newExp = new ExpressionGreaterOrEqual();
				break;
			case "LessOrEqual":
				newExp = new ExpressionLessOrEqual();
				break;
			case "Not":
				newExp = new ExpressionNot();
				break;
			case "Group":
				newExp = new ExpressionGroup();
				break;
			case "IsChecked":
				newExp = new SpecExpChecked();
				break;
			case "IsEnabled":
				newExp = new SpecExpEnabled();
				break;
			case "IsExpanded":
				newExp = new SpecExpExpanded();
				break;
			case "HasParameter":
				newExp = new SpecExpHasParameter();
				break;
			case "IsNamed":
				newExp = new SpecExpIsNamed();
				break;
			case "IsObjectOfType":
				newExp = new SpecExpIsObjectOfType();
				break;
			case "IsSelected":
				newExp = new SpecExpSelected();
				break;
			case "IsVisible":
				newExp = new SpecExpVisible();
				break;
			case "IsValueInList":
				newExp = new SpecExpIsValueInList();
				break;
			case "ObjectValue":
				newExp = new SpecExpObjectValue();
				break;
			case "ParameterValue":
				newExp = new SpecExpParamValue();
				break;
			case "ControlValue":
				newExp = new SpecExpViewControlValue();
				break;
			default:
				newExp = new ExpressionValue();
				break;
		}

		// When there is no root yet, the new node becomes the root and nothing is added. Otherwise
		// it goes under the current node at m_selectedPos.
		if (m_expression == null)
		{
			m_expression = newExp;
		}
		else
		{
			this.CurrentExpression.Add( m_selectedPos, newExp);
		}
		// m_selectedPos is not reset here. For example, click an And node's "Right" link and
		// insert Equal: Equal goes to And's "Right" and becomes current. A following insert then
		// goes to Equal's "Right".
		expressionPanel1.Rebuild(m_expression);
		this.CurrentExpression = newExp;

	}


	private void m_removeBtn_Click(object sender, System.EventArgs e)
	{
	}

	private void insertValueNodeToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("Value");
	}

	private void andToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("And");
	}

	private void orToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("Or");

	}

	private void equalToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("Equal");

	}

	/// <summary>
	/// geToolStripMenuItem is the "Greater Than" item, so it inserts GreaterThan, not
	/// GreaterOrEqual.
	/// </summary>
	private void geToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("GreaterThan");

	}

	private void greaterOrEqualToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("GreaterOrEqual");

	}

	private void lessThanToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("LessThan");

	}

	private void lessThanOrEqualToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("LessOrEqual");

	}

	private void notToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("Not");
	}

	private void notEqualToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("NotEqual");
	}

	private void groupToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("Group");
	}

	/// <summary>
	/// The panel reports the clicked node and, when a child slot was clicked, its position.
	/// </summary>
	private void expressionPanel1_OnLinkClicked(object sender, ExpressionPanelEventArgs args)
	{
		this.CurrentExpression = args.Expression;

		// Null is turned into String.Empty, so m_selectedPos is never null after a click.
		if (String.IsNullOrEmpty(args.ChildPos) == false)
		{
			m_selectedPos = args.ChildPos;
		}
		else
		{
			m_selectedPos = String.Empty;
		}
	}

	/// <summary>
	/// Handler for toolStripButton1: copies the identity and value boxes into the current value
	/// node, then redraws.
	/// </summary>
	private void toolStripButton1_Click(object sender, System.EventArgs e)
	{
		if (this.CurrentExpression is IExpressionValue)
		{
			IExpressionValue expressionValue = (IExpressionValue)CurrentExpression;
			expressionValue.Identifier = m_identityBox.Text;
			expressionValue.Value = m_valueBox.Text;
		}

		// The redraw starts from the root, so the whole tree is drawn again even when the current
		// node is not a value node.
		this.expressionPanel1.Rebuild(this.Expression);
	}

	/// <summary>
	/// fToolStripMenuItem is the "Insert Object Value Node" item.
	/// </summary>
	private void fToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("ObjectValue");
	}

	private void insertObjectParameterValueToolStripMenuItem1_Click(object sender, System.EventArgs e)
	{
		InsertExpression("ParameterValue");
	}

	private void insertControlValueToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("ControlValue");

	}

	private void hasParameterToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("HasParameter");

	}

	private void isCheckedToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsChecked");

	}

	private void isEnabledToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsEnabled");

	}

	private void isExpandedToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsExpanded");

	}

	private void isNamedToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsNamed");

	}

	private void isObjectOfTypeToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsObjectOfType");

	}

	private void isSelectedToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsSelected");

	}

	private void isValueInListToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsValueInList");

	}

	private void isVisibleToolStripMenuItem_Click(object sender, System.EventArgs e)
	{
		InsertExpression("IsVisible");

	}

	/// <summary> 
	/// Clean up any resources being used.
	/// </summary>
	protected override void Dispose(bool disposing)
	{
		// Managed components are released only on an explicit Dispose, not during finalization.
		if (disposing)
		{
			if (components != null)
			{
				components.Dispose();
			}
		}
		base.Dispose(disposing);
	}

	#region Designer generated code

	/// <summary>
	/// Designer container for components. Dispose releases it only when it is not null.
	/// </summary>
	private System.ComponentModel.IContainer components;

	/// <summary> 
	/// Required method for Designer support - do not modify 
	/// the contents of this method with the code editor.
	/// </summary>
	private void InitializeComponent()
	{
		System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ExpressionViewer));
        this.toolStrip1 = new System.Windows.Forms.ToolStrip();
        this.toolStripDropDownButton1 = new System.Windows.Forms.ToolStripDropDownButton();
        this.insertValueNodeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.insertOpToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.andToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.orToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.equalToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.geToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.greaterOrEqualToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.lessThanToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.lessThanOrEqualToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.notToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.notEqualToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.groupToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.toolStripSeparator1 = new System.Windows.Forms.ToolStripSeparator();
        this.insertSpecdValueNodeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.fToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.insertObjectParameterValueToolStripMenuItem1 = new System.Windows.Forms.ToolStripMenuItem();
        this.insertControlValueToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.insertSpecTestToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.hasParameterToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isCheckedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isEnabledToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isExpandedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isNamedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isObjectOfTypeToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isSelectedToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isValueInListToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.isVisibleToolStripMenuItem = new System.Windows.Forms.ToolStripMenuItem();
        this.m_removeBtn = new System.Windows.Forms.ToolStripButton();
        this.toolStripButton1 = new System.Windows.Forms.ToolStripButton();
        this.m_identityBox = new System.Windows.Forms.TextBox();
        this.m_identityLbl = new System.Windows.Forms.Label();
        this.m_valueBox = new System.Windows.Forms.TextBox();
        this.m_valueLbl = new System.Windows.Forms.Label();
        this.m_paramBox = new System.Windows.Forms.TextBox();
        this.m_paramLbl = new System.Windows.Forms.Label();
        this.expressionPanel1 = new Welvoro.Comm.Gui.UserControls.ExpressionPanel();
        this.toolStrip1.SuspendLayout();
        this.SuspendLayout();
        // 
        // toolStrip1
        // 
        this.toolStrip1.Items.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.toolStripDropDownButton1,
            this.m_removeBtn,
            this.toolStripButton1});
        this.toolStrip1.Location = new System.Drawing.Point(0, 0);
        this.toolStrip1.Name = "toolStrip1";
        this.toolStrip1.Size = new System.Drawing.Size(211, 25);
        this.toolStrip1.TabIndex = 1;
        this.toolStrip1.Text = "toolStrip1";
        // 
        // toolStripDropDownButton1
        // 
        this.toolStripDropDownButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
        this.toolStripDropDownButton1.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.insertValueNodeToolStripMenuItem,
            this.insertOpToolStripMenuItem,
            this.toolStripSeparator1,
            this.insertSpecdValueNodeToolStripMenuItem,
            this.insertSpecTestToolStripMenuItem});
        this.toolStripDropDownButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripDropDownButton1.Image")));
        this.toolStripDropDownButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
        this.toolStripDropDownButton1.Name = "toolStripDropDownButton1";
        this.toolStripDropDownButton1.Size = new System.Drawing.Size(29, 22);
        this.toolStripDropDownButton1.Text = "toolStripDropDownButton1";
        // 
        // insertValueNodeToolStripMenuItem
        // 
        this.insertValueNodeToolStripMenuItem.Name = "insertValueNodeToolStripMenuItem";
        this.insertValueNodeToolStripMenuItem.Size = new System.Drawing.Size(195, 22);
        this.insertValueNodeToolStripMenuItem.Text = "Insert Value Node";
        this.insertValueNodeToolStripMenuItem.Click += new System.EventHandler(this.insertValueNodeToolStripMenuItem_Click);
        // 
        // insertOpToolStripMenuItem
        // 
        this.insertOpToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.andToolStripMenuItem,
            this.orToolStripMenuItem,
            this.equalToolStripMenuItem,
            this.geToolStripMenuItem,
            this.greaterOrEqualToolStripMenuItem,
            this.lessThanToolStripMenuItem,
            this.lessThanOrEqualToolStripMenuItem,
            this.notToolStripMenuItem,
            this.notEqualToolStripMenuItem,
            this.groupToolStripMenuItem});
        this.insertOpToolStripMenuItem.Name = "insertOpToolStripMenuItem";
        this.insertOpToolStripMenuItem.Size = new System.Drawing.Size(195, 22);
        this.insertOpToolStripMenuItem.Text = "Insert Basic Op";
        // 
        // andToolStripMenuItem
        // 
        this.andToolStripMenuItem.Name = "andToolStripMenuItem";
        this.andToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.andToolStripMenuItem.Text = "And";
        this.andToolStripMenuItem.Click += new System.EventHandler(this.andToolStripMenuItem_Click);
        // 
        // orToolStripMenuItem
        // 
        this.orToolStripMenuItem.Name = "orToolStripMenuItem";
        this.orToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.orToolStripMenuItem.Text = "Or";
        this.orToolStripMenuItem.Click += new System.EventHandler(this.orToolStripMenuItem_Click);
        // 
        // equalToolStripMenuItem
        // 
        this.equalToolStripMenuItem.Name = "equalToolStripMenuItem";
        this.equalToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.equalToolStripMenuItem.Text = "Equal";
        this.equalToolStripMenuItem.Click += new System.EventHandler(this.equalToolStripMenuItem_Click);
        // 
        // geToolStripMenuItem
        // 
        this.geToolStripMenuItem.Name = "geToolStripMenuItem";
        this.geToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.geToolStripMenuItem.Text = "Greater Than";
        this.geToolStripMenuItem.Click += new System.EventHandler(this.geToolStripMenuItem_Click);
        // 
        // greaterOrEqualToolStripMenuItem
        // 
        this.greaterOrEqualToolStripMenuItem.Name = "greaterOrEqualToolStripMenuItem";
        this.greaterOrEqualToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.greaterOrEqualToolStripMenuItem.Text = "Greater or Equal";
        this.greaterOrEqualToolStripMenuItem.Click += new System.EventHandler(this.greaterOrEqualToolStripMenuItem_Click);
        // 
        // lessThanToolStripMenuItem
        // 
        this.lessThanToolStripMenuItem.Name = "lessThanToolStripMenuItem";
        this.lessThanToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.lessThanToolStripMenuItem.Text = "Less Than";
        this.lessThanToolStripMenuItem.Click += new System.EventHandler(this.lessThanToolStripMenuItem_Click);
        // 
        // lessThanOrEqualToolStripMenuItem
        // 
        this.lessThanOrEqualToolStripMenuItem.Name = "lessThanOrEqualToolStripMenuItem";
        this.lessThanOrEqualToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.lessThanOrEqualToolStripMenuItem.Text = "Less Than or Equal";
        this.lessThanOrEqualToolStripMenuItem.Click += new System.EventHandler(this.lessThanOrEqualToolStripMenuItem_Click);
        // 
        // notToolStripMenuItem
        // 
        this.notToolStripMenuItem.Name = "notToolStripMenuItem";
        this.notToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.notToolStripMenuItem.Text = "Not";
        this.notToolStripMenuItem.Click += new System.EventHandler(this.notToolStripMenuItem_Click);
        // 
        // notEqualToolStripMenuItem
        // 
        this.notEqualToolStripMenuItem.Name = "notEqualToolStripMenuItem";
        this.notEqualToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.notEqualToolStripMenuItem.Text = "Not Equal";
        this.notEqualToolStripMenuItem.Click += new System.EventHandler(this.notEqualToolStripMenuItem_Click);
        // 
        // groupToolStripMenuItem
        // 
        this.groupToolStripMenuItem.Name = "groupToolStripMenuItem";
        this.groupToolStripMenuItem.Size = new System.Drawing.Size(172, 22);
        this.groupToolStripMenuItem.Text = "Group";
        this.groupToolStripMenuItem.Click += new System.EventHandler(this.groupToolStripMenuItem_Click);
        // 
        // toolStripSeparator1
        // 
        this.toolStripSeparator1.Name = "toolStripSeparator1";
        this.toolStripSeparator1.Size = new System.Drawing.Size(192, 6);
        // 
        // insertSpecdValueNodeToolStripMenuItem
        // 
        this.insertSpecdValueNodeToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.fToolStripMenuItem,
            this.insertObjectParameterValueToolStripMenuItem1,
            this.insertControlValueToolStripMenuItem});
        this.insertSpecdValueNodeToolStripMenuItem.Name = "insertSpecdValueNodeToolStripMenuItem";
        this.insertSpecdValueNodeToolStripMenuItem.Size = new System.Drawing.Size(195, 22);
        this.insertSpecdValueNodeToolStripMenuItem.Text = "Insert Spec Value Node";
        // 
        // fToolStripMenuItem
        // 
        this.fToolStripMenuItem.Name = "fToolStripMenuItem";
        this.fToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
        this.fToolStripMenuItem.Text = "Insert Object Value Node";
        this.fToolStripMenuItem.Click += new System.EventHandler(this.fToolStripMenuItem_Click);
        // 
        // insertObjectParameterValueToolStripMenuItem1
        // 
        this.insertObjectParameterValueToolStripMenuItem1.Name = "insertObjectParameterValueToolStripMenuItem1";
        this.insertObjectParameterValueToolStripMenuItem1.Size = new System.Drawing.Size(230, 22);
        this.insertObjectParameterValueToolStripMenuItem1.Text = "Insert Object Parameter Value";
        this.insertObjectParameterValueToolStripMenuItem1.Click += new System.EventHandler(this.insertObjectParameterValueToolStripMenuItem1_Click);
        // 
        // insertControlValueToolStripMenuItem
        // 
        this.insertControlValueToolStripMenuItem.Name = "insertControlValueToolStripMenuItem";
        this.insertControlValueToolStripMenuItem.Size = new System.Drawing.Size(230, 22);
        this.insertControlValueToolStripMenuItem.Text = "Insert Control Value";
        this.insertControlValueToolStripMenuItem.Click += new System.EventHandler(this.insertControlValueToolStripMenuItem_Click);
        // 
        // insertSpecTestToolStripMenuItem
        // 
        this.insertSpecTestToolStripMenuItem.DropDownItems.AddRange(new System.Windows.Forms.ToolStripItem[] {
            this.hasParameterToolStripMenuItem,
            this.isCheckedToolStripMenuItem,
            this.isEnabledToolStripMenuItem,
            this.isExpandedToolStripMenuItem,
            this.isNamedToolStripMenuItem,
            this.isObjectOfTypeToolStripMenuItem,
            this.isSelectedToolStripMenuItem,
            this.isValueInListToolStripMenuItem,
            this.isVisibleToolStripMenuItem});
        this.insertSpecTestToolStripMenuItem.Name = "insertSpecTestToolStripMenuItem";
        this.insertSpecTestToolStripMenuItem.Size = new System.Drawing.Size(195, 22);
        this.insertSpecTestToolStripMenuItem.Text = "Insert Spec Test";
        // 
        // hasParameterToolStripMenuItem
        // 
        this.hasParameterToolStripMenuItem.Name = "hasParameterToolStripMenuItem";
        this.hasParameterToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.hasParameterToolStripMenuItem.Text = "Has Parameter";
        this.hasParameterToolStripMenuItem.Click += new System.EventHandler(this.hasParameterToolStripMenuItem_Click);
        // 
        // isCheckedToolStripMenuItem
        // 
        this.isCheckedToolStripMenuItem.Name = "isCheckedToolStripMenuItem";
        this.isCheckedToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isCheckedToolStripMenuItem.Text = "Is Checked";
        this.isCheckedToolStripMenuItem.Click += new System.EventHandler(this.isCheckedToolStripMenuItem_Click);
        // 
        // isEnabledToolStripMenuItem
        // 
        this.isEnabledToolStripMenuItem.Name = "isEnabledToolStripMenuItem";
        this.isEnabledToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isEnabledToolStripMenuItem.Text = "Is Enabled";
        this.isEnabledToolStripMenuItem.Click += new System.EventHandler(this.isEnabledToolStripMenuItem_Click);
        // 
        // isExpandedToolStripMenuItem
        // 
        this.isExpandedToolStripMenuItem.Name = "isExpandedToolStripMenuItem";
        this.isExpandedToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isExpandedToolStripMenuItem.Text = "Is Expanded";
        this.isExpandedToolStripMenuItem.Click += new System.EventHandler(this.isExpandedToolStripMenuItem_Click);
        // 
        // isNamedToolStripMenuItem
        // 
        this.isNamedToolStripMenuItem.Name = "isNamedToolStripMenuItem";
        this.isNamedToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isNamedToolStripMenuItem.Text = "Is Named";
        this.isNamedToolStripMenuItem.Click += new System.EventHandler(this.isNamedToolStripMenuItem_Click);
        // 
        // isObjectOfTypeToolStripMenuItem
        // 
        this.isObjectOfTypeToolStripMenuItem.Name = "isObjectOfTypeToolStripMenuItem";
        this.isObjectOfTypeToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isObjectOfTypeToolStripMenuItem.Text = "Is Object Of Type";
        this.isObjectOfTypeToolStripMenuItem.Click += new System.EventHandler(this.isObjectOfTypeToolStripMenuItem_Click);
        // 
        // isSelectedToolStripMenuItem
        // 
        this.isSelectedToolStripMenuItem.Name = "isSelectedToolStripMenuItem";
        this.isSelectedToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isSelectedToolStripMenuItem.Text = "Is Selected";
        this.isSelectedToolStripMenuItem.Click += new System.EventHandler(this.isSelectedToolStripMenuItem_Click);
        // 
        // isValueInListToolStripMenuItem
        // 
        this.isValueInListToolStripMenuItem.Name = "isValueInListToolStripMenuItem";
        this.isValueInListToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isValueInListToolStripMenuItem.Text = "Is Value In List";
        this.isValueInListToolStripMenuItem.Click += new System.EventHandler(this.isValueInListToolStripMenuItem_Click);
        // 
        // isVisibleToolStripMenuItem
        // 
        this.isVisibleToolStripMenuItem.Name = "isVisibleToolStripMenuItem";
        this.isVisibleToolStripMenuItem.Size = new System.Drawing.Size(165, 22);
        this.isVisibleToolStripMenuItem.Text = "Is Visible";
        this.isVisibleToolStripMenuItem.Click += new System.EventHandler(this.isVisibleToolStripMenuItem_Click);
        // 
        // m_removeBtn
        // 
        this.m_removeBtn.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
        this.m_removeBtn.Image = ((System.Drawing.Image)(resources.GetObject("m_removeBtn.Image")));
        this.m_removeBtn.ImageTransparentColor = System.Drawing.Color.Magenta;
        this.m_removeBtn.Name = "m_removeBtn";
        this.m_removeBtn.Size = new System.Drawing.Size(23, 22);
        this.m_removeBtn.Text = "Remove";
        this.m_removeBtn.Click += new System.EventHandler(this.m_removeBtn_Click);
        // 
        // toolStripButton1
        // 
        this.toolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image;
        this.toolStripButton1.Image = ((System.Drawing.Image)(resources.GetObject("toolStripButton1.Image")));
        this.toolStripButton1.ImageTransparentColor = System.Drawing.Color.Magenta;
        this.toolStripButton1.Name = "toolStripButton1";
        this.toolStripButton1.Size = new System.Drawing.Size(23, 22);
        this.toolStripButton1.Text = "toolStripButton1";
        this.toolStripButton1.Click += new System.EventHandler(this.toolStripButton1_Click);
        // 
        // m_identityBox
        // 
        this.m_identityBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.m_identityBox.Location = new System.Drawing.Point(51, 158);
        this.m_identityBox.Name = "m_identityBox";
        this.m_identityBox.Size = new System.Drawing.Size(157, 20);
        this.m_identityBox.TabIndex = 3;
        // 
        // m_identityLbl
        // 
        this.m_identityLbl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
        this.m_identityLbl.AutoSize = true;
        this.m_identityLbl.Location = new System.Drawing.Point(4, 163);
        this.m_identityLbl.Name = "m_identityLbl";
        this.m_identityLbl.Size = new System.Drawing.Size(44, 13);
        this.m_identityLbl.TabIndex = 4;
        this.m_identityLbl.Text = "Identity:";
        // 
        // m_valueBox
        // 
        this.m_valueBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.m_valueBox.Location = new System.Drawing.Point(51, 184);
        this.m_valueBox.Name = "m_valueBox";
        this.m_valueBox.Size = new System.Drawing.Size(157, 20);
        this.m_valueBox.TabIndex = 5;
        // 
        // m_valueLbl
        // 
        this.m_valueLbl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
        this.m_valueLbl.AutoSize = true;
        this.m_valueLbl.Location = new System.Drawing.Point(4, 187);
        this.m_valueLbl.Name = "m_valueLbl";
        this.m_valueLbl.Size = new System.Drawing.Size(37, 13);
        this.m_valueLbl.TabIndex = 6;
        this.m_valueLbl.Text = "Value:";
        // 
        // m_paramBox
        // 
        this.m_paramBox.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.m_paramBox.Location = new System.Drawing.Point(51, 208);
        this.m_paramBox.Name = "m_paramBox";
        this.m_paramBox.Size = new System.Drawing.Size(157, 20);
        this.m_paramBox.TabIndex = 9;
        // 
        // m_paramLbl
        // 
        this.m_paramLbl.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
        this.m_paramLbl.AutoSize = true;
        this.m_paramLbl.Location = new System.Drawing.Point(3, 211);
        this.m_paramLbl.Name = "m_paramLbl";
        this.m_paramLbl.Size = new System.Drawing.Size(40, 13);
        this.m_paramLbl.TabIndex = 10;
        this.m_paramLbl.Text = "Param:";
        // 
        // expressionPanel1
        // 
        this.expressionPanel1.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom) 
            | System.Windows.Forms.AnchorStyles.Left) 
            | System.Windows.Forms.AnchorStyles.Right)));
        this.expressionPanel1.AutoScroll = true;
        this.expressionPanel1.AutoSize = true;
        this.expressionPanel1.Location = new System.Drawing.Point(3, 28);
        this.expressionPanel1.Name = "expressionPanel1";
        this.expressionPanel1.Size = new System.Drawing.Size(205, 124);
        this.expressionPanel1.TabIndex = 2;
        this.expressionPanel1.OnLinkClicked += new Welvoro.Comm.Gui.UserControls.OnLinkClickedHandler(this.expressionPanel1_OnLinkClicked);
        // 
        // ExpressionViewer
        // 
        this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
        this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
        this.Controls.Add(this.m_paramLbl);
        this.Controls.Add(this.m_paramBox);
        this.Controls.Add(this.m_valueLbl);
        this.Controls.Add(this.m_valueBox);
        this.Controls.Add(this.m_identityLbl);
        this.Controls.Add(this.m_identityBox);
        this.Controls.Add(this.expressionPanel1);
        this.Controls.Add(this.toolStrip1);
        this.Name = "ExpressionViewer";
        this.Size = new System.Drawing.Size(211, 228);
        this.toolStrip1.ResumeLayout(false);
        this.toolStrip1.PerformLayout();
        this.ResumeLayout(false);
        this.PerformLayout();

	}
	#endregion

	private ToolStrip toolStrip1;
	private ToolStripButton m_removeBtn;


	/// <summary>
	/// Draws the tree and raises OnLinkClicked, which drives node selection.
	/// </summary>
	private ExpressionPanel expressionPanel1;
    private System.Windows.Forms.ToolStripDropDownButton toolStripDropDownButton1;
    private System.Windows.Forms.ToolStripMenuItem insertValueNodeToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem insertOpToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem andToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem orToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem equalToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem greaterOrEqualToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem lessThanToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem lessThanOrEqualToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem notToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem notEqualToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem groupToolStripMenuItem;
    /// <summary>
    /// Labelled "Greater Than" in the menu despite its name.
    /// </summary>
    private System.Windows.Forms.ToolStripMenuItem geToolStripMenuItem;
    private System.Windows.Forms.TextBox m_identityBox;
    private System.Windows.Forms.Label m_identityLbl;
    private System.Windows.Forms.TextBox m_valueBox;
    private System.Windows.Forms.Label m_valueLbl;
    /// <summary>
    /// Button that commits the text box contents to the current value node.
    /// </summary>
    private System.Windows.Forms.ToolStripButton toolStripButton1;
    private System.Windows.Forms.ToolStripSeparator toolStripSeparator1;
    private System.Windows.Forms.ToolStripMenuItem insertSpecdValueNodeToolStripMenuItem;
    /// <summary>
    /// Menu item that inserts a SpecExpObjectValue.
    /// </summary>
    private System.Windows.Forms.ToolStripMenuItem fToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem insertObjectParameterValueToolStripMenuItem1;
    private System.Windows.Forms.ToolStripMenuItem insertSpecTestToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem hasParameterToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isCheckedToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isEnabledToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isExpandedToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isNamedToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isObjectOfTypeToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isSelectedToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isValueInListToolStripMenuItem;
    private System.Windows.Forms.ToolStripMenuItem isVisibleToolStripMenuItem;
    /// <summary>
    /// Enabled only for SpecExpParamValue nodes; the setter fills it from ParameterName.
    /// </summary>
    private System.Windows.Forms.TextBox m_paramBox;
    private System.Windows.Forms.Label m_paramLbl;
    private System.Windows.Forms.ToolStripMenuItem insertControlValueToolStripMenuItem;
}

}
