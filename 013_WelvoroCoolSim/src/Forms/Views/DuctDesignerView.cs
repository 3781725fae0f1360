/*
 * A Windows Forms dialog for editing a duct system. A tree lists the main duct with its nested sub
 * ducts and diffusers, and one of three property panels edits the selected object. Data arrives
 * through HandleCommandEvent as a dictionary holding a ViewData. loadComponents copies it into the
 * tree, sliders and combo boxes while their change handlers are unhooked, then hooks them again.
 * User edits go the other way: a handler calls a fire method, which packs the values and usually
 * the selected node's Name into a dictionary and raises FireViewPropertyChanged under a command
 * name. The last command name is kept in m_CurrentCommand, and loadTree reads it on the next
 * reload to decide whether the cached tree must be rebuilt.
 */
namespace Welvoro.CoolSim.Forms.Views
{
    using Welvoro.Comm.AtomLists;
    using Welvoro.Comm.Base;
    using Welvoro.Comm.Commands;
    using Welvoro.Comm.Context;
    using Welvoro.Comm.Extensions;
    using static Welvoro.CoolSim.Extensions.DuctSystemManager;
    using Welvoro.CoolSim.Forms.Controllers;
    using Welvoro.CoolSim.Forms.UserControls;
    using Welvoro.Graphics.Base;
    using System;
    using System.Collections.Generic;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Windows.Forms;
    using Color = System.Drawing.Color;
    using static Welvoro.CoolSim.Forms.UserControls.SliderControl;

    /// <summary>
    /// Holds one ViewData at a time in m_viewData. Its ObjectType picks which panel's controls are
    /// filled, while the selected tree node's Tag picks which panel is shown.
    /// </summary>
    public class DuctDesignerView : ViewBase
    {
        /// <summary>
        /// InitializeComponent builds every control and wires the button, check box, direction
        /// combo and link clicks. The slider, unit, axis, percentage and renaming handlers stay
        /// unhooked until the first loadComponents calls connectComponents.
        /// </summary>
        public DuctDesignerView(ICommContext context)
          : base(context)
        {
            InitializeComponent();
        }

        public override void HandleCommandEvent(IModel sender, CommandEventArgs args)
        {
            try
            {
                // Commands other than these two are ignored. Any exception from loading, including
                // the wrapped "Invalid Input Data." ones, is handed to the application's message
                // library with the command's context instead of reaching the sender.
                switch (args.CommandName)
                {
                    // UpdateAndShow is the first-show path: it also hooks tree selection and shows
                    // the form. ReloadData only refreshes the controls of a form that is already
                    // open.
                    case "UpdateAndShow":
                        updateAndShow(args.Data);
                        break;
                    case "ReloadData":
                        this.reloadData(args.Data);
                        break;
                }
            }
            catch (Exception ex)
            {
                ((MessageLibrary)((CoolSimApplication)args.Context.CurrentApplication)["Messages"]).AddException(ex, args.Context);
            }
        }

        private void updateAndShow(Dictionary<string, object> data)
        {
            try
            {
                // A missing "ViewData" key throws KeyNotFoundException. A value of another type
                // becomes null through as, and loadComponents then fails on it. Both failures end
                // up wrapped below.
                this.m_viewData = data["ViewData"] as ViewData;
                // Tree selection is hooked here rather than in connectComponents. It therefore
                // stays live while loadComponents unhooks the input handlers, and the selection
                // made at the end of loading reaches treeHierarchy_AfterSelect.
                this.treeHierarchy.AfterSelect += new TreeViewEventHandler(this.treeHierarchy_AfterSelect);
                this.reloadData(data);
                base.Show();
            }
            catch (Exception ex)
            {
                // Only the inner exception's message is kept, after a line naming invalid input.
                // HandleCommandEvent catches the result and reports it.
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        private void reloadData(Dictionary<string, object> data)
        {
            try
            {
                // Replaces the view data wholesale. The tree cache in m_treeNodes survives, and
                // loadTree decides whether to rebuild it.
                this.m_viewData = data["ViewData"] as ViewData;
                this.loadComponents();
            }
            catch (Exception ex)
            {
                throw new Exception("Invalid Input Data.\n" + ex.Message);
            }
        }

        private void loadComponents()
        {
            // Handlers are unhooked first so that filling sliders, unit combos and the axis combo
            // from the view data cannot reach the fire methods and send values back that came from
            // the model. connectComponents restores them once everything is filled.
            this.disconnectComponents();
            // Only the panel matching ObjectType is filled. An unknown type fills none, but the
            // tree is still built and a node still selected.
            if (this.m_viewData.ObjectType == "MainDuct")
                this.loadMainDuctInputControls();
            else if (this.m_viewData.ObjectType == "SubDuct")
                this.loadSubDuctInputControls();
            else if (this.m_viewData.ObjectType == "Diffuser")
                this.loadDiffuserInputControls();
            this.loadTree();
            // The indexer throws KeyNotFoundException when SelectedObject is not an ID placed in
            // the tree, and reloadData wraps that as invalid input.
            TreeNode treeNode = this.m_treeNodes[this.m_viewData.SelectedObject];
            this.renamingControl.Text = treeNode.Text;
            // The tab title follows the node text; for example, a node named Main gives "Main
            // Properties".
            this.tabControl.TabPages[0].Text = treeNode.Text + " Properties";
            this.connectComponents();
            // Assigning SelectedNode raises AfterSelect, which shows the panel for the node's Tag
            // and sends ObjectSelected. When the node is already selected, the assignment is
            // skipped and neither happens.
            if (this.treeHierarchy.SelectedNode == null || this.treeHierarchy.SelectedNode != treeNode)
                this.treeHierarchy.SelectedNode = treeNode;
            // The highlight is applied here as well, because AfterSelect does not run when the
            // selection is left unchanged.
            treeNode.BackColor = Color.SkyBlue;
            this.m_lastSelectedNode = treeNode;
        }

        private void loadTree()
        {
            // A null hierarchy throws here, and reloadData wraps it as invalid input.
            if (this.m_viewData.Hierarchy == null)
                throw new Exception("No hierarchy found!");
            // Check if saved in memory to avoid loading elements each time showing the component
            bool reload = false;
            if (this.m_treeNodes.ContainsKey(this.m_viewData.SelectedObject))
            {
                // These four commands change node names or the set of nodes, so a cached tree
                // would show stale entries. After any other command, such as UpdateSize or
                // ObjectSelected, the existing nodes are reused. For example, after RenameObject
                // the tree is rebuilt even though the selected ID is already cached.
                if (this.m_CurrentCommand == "RenameObject"
                    || this.m_CurrentCommand == "AddDuct"
                    || this.m_CurrentCommand == "AddDiffuser"
                    || this.m_CurrentCommand == "RemoveObject")
                {
                    reload = true;
                }
            }
            else
            {
                // An ID not yet in the cache, as on the first load, always forces a rebuild.
                reload = true;
            }

            if (!reload)
                return;

            // Reload the tree
            this.m_treeNodes.Clear();
            // The cache and the control are cleared together and refilled in pairs, so after a
            // rebuild each node in the tree has one cache entry keyed by its ID.
            this.treeHierarchy.Nodes.Clear();
            // Adding the main duct
            TreeNode m = this.treeHierarchy.Nodes.Add(this.m_viewData.Hierarchy.ID, this.m_viewData.Hierarchy.Name);
            // Tag holds the object type string that treeHierarchy_AfterSelect switches on to
            // choose a panel.
            m.Tag = "MainDuct";
            this.m_treeNodes.Add(this.m_viewData.Hierarchy.ID, m);

            // Sub ducts are added before the main duct's own diffusers, so they come first among
            // the root's children.
            if (this.m_viewData.Hierarchy.SubDucts.Count > 0)
                this.addDuctDiffuserNodes(m, this.m_viewData.Hierarchy);

            if (this.m_viewData.Hierarchy.Diffusers.Count > 0)
            {
                foreach (string key in this.m_viewData.Hierarchy.Diffusers.Keys)
                {
                    // Diffusers maps display text to ID: each dictionary key becomes the node
                    // text, and its value becomes the node Name and the cache key.
                    TreeNode diffuser = m.Nodes.Add(this.m_viewData.Hierarchy.Diffusers[key], key);
                    diffuser.Tag = "Diffuser";
                    // Dictionary.Add throws ArgumentException if two objects anywhere in the
                    // hierarchy share an ID.
                    this.m_treeNodes.Add(this.m_viewData.Hierarchy.Diffusers[key], diffuser);
                }
            }

            // Expanding every level keeps nested sub ducts and diffusers visible after each
            // rebuild.
            this.treeHierarchy.ExpandAll();
        }

        /// <summary>
        /// Walks the sub-duct tree depth first: each sub duct's own sub ducts go below it before
        /// its diffusers, with the same ID, text and Tag rules as the root level. For example, a
        /// root with sub duct A, which holds sub duct B and diffuser d, gives Main &gt; A &gt; B,
        /// and then d under A after B.
        /// </summary>
        private void addDuctDiffuserNodes(TreeNode parentNode, DuctHierarchy hierarchy)
        {
            foreach (DuctHierarchy subduct in hierarchy.SubDucts)
            {
                TreeNode subductNode = parentNode.Nodes.Add(subduct.ID, subduct.Name);
                subductNode.Tag = "SubDuct";
                this.m_treeNodes.Add(subduct.ID, subductNode);
                if (subduct.SubDucts.Count > 0)
                    this.addDuctDiffuserNodes(subductNode, subduct);
                if (subduct.Diffusers.Count > 0)
                {
                    foreach (string key in subduct.Diffusers.Keys)
                    {
                        TreeNode diffuser = subductNode.Nodes.Add(subduct.Diffusers[key], key);
                        diffuser.Tag = "Diffuser";
                        this.m_treeNodes.Add(subduct.Diffusers[key], diffuser);
                    }
                }
            }
        }

        /// <summary>
        /// Hooks 22 value-changed handlers on the sliders, the unit, axis and direction combos, the
        /// percentage box and the renaming control. Buttons and check boxes are wired once in
        /// InitializeComponent and are not touched here.
        /// </summary>
        private void connectComponents()
        {
            this.mdCBAxis.SelectedIndexChanged += new EventHandler(this.mdCBAxis_SelectedIndexChanged);
            this.startXMDSlider.OnValueChanged += new ValueChangedHandler(this.startXMDSlider_OnValueChanged);
            this.startYMDSlider.OnValueChanged += new ValueChangedHandler(this.startYMDSlider_OnValueChanged);
            this.startZMDSlider.OnValueChanged += new ValueChangedHandler(this.startZMDSlider_OnValueChanged);
            this.dimension1MDSlider.OnValueChanged += new ValueChangedHandler(this.dimension1MDSlider_OnValueChanged);
            this.dimension2MDSlider.OnValueChanged += new ValueChangedHandler(this.dimension2MDSlider_OnValueChanged);
            this.lengthMDSlider.OnValueChanged += new ValueChangedHandler(this.lengthMDSlider_OnValueChanged);
            this.comboMDPreferedUnit.SelectedIndexChanged += new EventHandler(this.comboMDPreferedUnit_SelectedIndexChanged);
            this.center1SDSlider.OnValueChanged += new ValueChangedHandler(this.center1SDSlider_OnValueChanged);
            this.center2SDSlider.OnValueChanged += new ValueChangedHandler(this.center2SDSlider_OnValueChanged);
            this.dimension1SDSlider.OnValueChanged += new ValueChangedHandler(this.dimension1SDSlider_OnValueChanged);
            this.dimension2SDSlider.OnValueChanged += new ValueChangedHandler(this.dimension2SDSlider_OnValueChanged);
            this.lengthSDSlider.OnValueChanged += new ValueChangedHandler(this.lengthSDSlider_OnValueChanged);
            this.sdCBDirection.SelectedIndexChanged += new EventHandler(this.sdCBDirection_SelectedIndexChanged);
            this.comboSDPreferedUnit.SelectedIndexChanged += new EventHandler(this.comboSDPreferedUnit_SelectedIndexChanged);
            this.diffuserPercentageOpening.ValueChanged += new EventHandler(this.diffuserPercentageOpening_ValueChanged);
            this.center1DfSlider.OnValueChanged += new ValueChangedHandler(this.center1DfSlider_OnValueChanged);
            this.center2DfSlider.OnValueChanged += new ValueChangedHandler(this.center2DfSlider_OnValueChanged);
            this.dimension1DfSlider.OnValueChanged += new ValueChangedHandler(this.dimension1DfSlider_OnValueChanged);
            this.dimension2DfSlider.OnValueChanged += new ValueChangedHandler(this.dimension2DfSlider_OnValueChanged);
            this.comboDDPreferedUnit.SelectedIndexChanged += new EventHandler(this.comboDDPreferedUnit_SelectedIndexChanged);
            this.renamingControl.OnValueChanged += new RenamingControl.ValueChangedHandler(this.renamingControl_OnValueChanged);
        }

        /// <summary>
        /// Delegate removal matches on target and method, so the new delegates built here remove
        /// the ones added in connectComponents. Removing a handler that was never added does
        /// nothing, which makes the call harmless on the first load.
        /// </summary>
        private void disconnectComponents()
        {
            this.mdCBAxis.SelectedIndexChanged -= new EventHandler(this.mdCBAxis_SelectedIndexChanged);
            this.startXMDSlider.OnValueChanged -= new ValueChangedHandler(this.startXMDSlider_OnValueChanged);
            this.startYMDSlider.OnValueChanged -= new ValueChangedHandler(this.startYMDSlider_OnValueChanged);
            this.startZMDSlider.OnValueChanged -= new ValueChangedHandler(this.startZMDSlider_OnValueChanged);
            this.dimension1MDSlider.OnValueChanged -= new ValueChangedHandler(this.dimension1MDSlider_OnValueChanged);
            this.dimension2MDSlider.OnValueChanged -= new ValueChangedHandler(this.dimension2MDSlider_OnValueChanged);
            this.lengthMDSlider.OnValueChanged -= new ValueChangedHandler(this.lengthMDSlider_OnValueChanged);
            this.comboMDPreferedUnit.SelectedIndexChanged -= new EventHandler(this.comboMDPreferedUnit_SelectedIndexChanged);
            this.center1SDSlider.OnValueChanged -= new ValueChangedHandler(this.center1SDSlider_OnValueChanged);
            this.center2SDSlider.OnValueChanged -= new ValueChangedHandler(this.center2SDSlider_OnValueChanged);
            this.dimension1SDSlider.OnValueChanged -= new ValueChangedHandler(this.dimension1SDSlider_OnValueChanged);
            this.dimension2SDSlider.OnValueChanged -= new ValueChangedHandler(this.dimension2SDSlider_OnValueChanged);
            this.lengthSDSlider.OnValueChanged -= new ValueChangedHandler(this.lengthSDSlider_OnValueChanged);
            this.sdCBDirection.SelectedIndexChanged -= new EventHandler(this.sdCBDirection_SelectedIndexChanged);
            this.comboSDPreferedUnit.SelectedIndexChanged -= new EventHandler(this.comboSDPreferedUnit_SelectedIndexChanged);
            this.diffuserPercentageOpening.ValueChanged -= new EventHandler(this.diffuserPercentageOpening_ValueChanged);
            this.center1DfSlider.OnValueChanged -= new ValueChangedHandler(this.center1DfSlider_OnValueChanged);
            this.center2DfSlider.OnValueChanged -= new ValueChangedHandler(this.center2DfSlider_OnValueChanged);
            this.dimension1DfSlider.OnValueChanged -= new ValueChangedHandler(this.dimension1DfSlider_OnValueChanged);
            this.dimension2DfSlider.OnValueChanged -= new ValueChangedHandler(this.dimension2DfSlider_OnValueChanged);
            this.comboDDPreferedUnit.SelectedIndexChanged -= new EventHandler(this.comboDDPreferedUnit_SelectedIndexChanged);
            this.renamingControl.OnValueChanged -= new RenamingControl.ValueChangedHandler(this.renamingControl_OnValueChanged);
        }

        /// <summary>
        /// Colors a TextBox red with white text and disables each listed control. For any other
        /// object, only the disabling happens; setValidInputColor reverses both.
        /// </summary>
        private void setInValidInputColor(
          object obj,
          List<Control> disabledControls)
        {
            if (obj is TextBox)
            {
                (obj as TextBox).BackColor = Color.Red;
                (obj as TextBox).ForeColor = Color.White;
            }
            foreach (Control disabledControl in disabledControls)
                disabledControl.Enabled = false;
        }

        /// <summary>
        /// Restores black-on-white TextBox colors and re-enables each listed control. An empty list
        /// only changes the colors.
        /// </summary>
        private void setValidInputColor(object obj, List<Control> enabledControls)
        {
            if (obj is TextBox)
            {
                (obj as TextBox).BackColor = Color.White;
                (obj as TextBox).ForeColor = Color.Black;
            }
            foreach (Control enabledControl in enabledControls)
                enabledControl.Enabled = true;
        }

        /// <summary>
        /// The three start sliders form one absolute X, Y, Z point whatever the main duct's axis,
        /// so a change on any one of them resends all three.
        /// </summary>
        private void fireMDStartPositionChanged()
        {
            TripletComm position = new TripletComm(this.startXMDSlider.Value, this.startYMDSlider.Value, this.startZMDSlider.Value);
            // SelectedNode.Name is the object ID set in loadTree. With no node selected, reading
            // it throws NullReferenceException.
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Position", position }
            };

            // UpdatePosition is not among loadTree's structural commands, so a reload after it
            // keeps the cached tree.
            m_CurrentCommand = "UpdatePosition";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireMDSizeChanged()
        {
            // The length slider feeds the component along the axis, and the two dimension sliders
            // fill the others in X, Y, Z order. For example, Axis.Y with length 4, dimension 1 at
            // 0.5 and dimension 2 at 0.3 gives a size of (0.5, 4, 0.3). Axis values other than X,
            // Y and Z leave the triplet as constructed.
            TripletComm size = new TripletComm();
            switch (m_viewData.Axis)
            {
                case Axis.X:
                    size.X.Value = lengthMDSlider.Value;
                    size.Y.Value = dimension1MDSlider.Value;
                    size.Z.Value = dimension2MDSlider.Value;
                    break;
                case Axis.Y:
                    size.X.Value = dimension1MDSlider.Value;
                    size.Y.Value = lengthMDSlider.Value;
                    size.Z.Value = dimension2MDSlider.Value;
                    break;
                case Axis.Z:
                    size.X.Value = dimension1MDSlider.Value;
                    size.Y.Value = dimension2MDSlider.Value;
                    size.Z.Value = lengthMDSlider.Value;
                    break;
            }

            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Size", size }
            };

            m_CurrentCommand = "UpdateSize";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireMDAxisChanged()
        {
            // Sends the axis that mdCBAxis_SelectedIndexChanged has just stored in m_viewData, not
            // the combo text, so that handler must update m_viewData before calling here.
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Axis", m_viewData.Axis }
            };

            m_CurrentCommand = "UpdateAxis";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDSizeChanged()
        {
            // Negative axes share the mapping of their positive ones, and the sign is sent
            // separately as the LengthDirection text. For example, Axis.NEG_X with length 2,
            // dimension 1 at 0.4 and dimension 2 at 0.3 gives (2, 0.4, 0.3) with direction
            // Negative.
            var size = new TripletComm();
            switch (this.m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    size.X.Value = this.lengthSDSlider.Value;
                    size.Y.Value = this.dimension1SDSlider.Value;
                    size.Z.Value = this.dimension2SDSlider.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    size.X.Value = this.dimension1SDSlider.Value;
                    size.Y.Value = this.lengthSDSlider.Value;
                    size.Z.Value = this.dimension2SDSlider.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    size.X.Value = this.dimension1SDSlider.Value;
                    size.Y.Value = this.dimension2SDSlider.Value;
                    size.Z.Value = this.lengthSDSlider.Value;
                    break;
            }

            // Text is the Positive or Negative choice, set in loadSubDuctInputControls or by the
            // user.
            var direction = this.sdCBDirection.Text;

            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Size", size },
                { "LengthDirection", direction }
            };
            m_CurrentCommand = "UpdateSize";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDCenterPositionChanged()
        {
            // The pair holds the two cross-axis centers in slider order, so its X and Y match
            // world X and Y only for the Z axes. For the X axes it carries the Y and Z centers,
            // and for the Y axes the X and Z centers.
            PairComm position = new PairComm();
            position.X.Value = this.center1SDSlider.Value;
            position.Y.Value = this.center2SDSlider.Value;
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Position", position }
            };
            this.m_CurrentCommand = "UpdatePosition";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDLengthDirectionChanged()
        {
            // Sends the direction alone under its own command, while fireSDSizeChanged also
            // carries it with the size.
            var text = this.sdCBDirection.Text;
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "LengthDirection", text }
            };
            m_CurrentCommand = "UpdateSubDuctLengthDirection";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDLockStateChanged()
        {
            // CheckBox toggles Checked before raising Click, so the value sent is the state the
            // user has just chosen.
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "LockState", checkBoxLock.Checked }
            };
            m_CurrentCommand = "UpdateLockState";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDConnectedStateChanged()
        {
            // Unlike the other sub-duct commands, this one carries no SelectedObject, only the
            // flag. The Update Connection button also resends it unchanged.
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "ConnectedState", checkBoxConnectedDuct.Checked }
            };
            m_CurrentCommand = "UpdateConnectedState";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireDiffuserSizeChanged()
        {
            // The component along the axis is always sent as 0, and the two dimension sliders fill
            // the other two in X, Y, Z order. For example, Axis.NEG_Z with dimensions 0.6 and 0.4
            // gives (0.6, 0.4, 0).
            var size = new TripletComm();
            switch (this.m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    size.X.Value = 0.0;
                    size.Y.Value = this.dimension1DfSlider.Value;
                    size.Z.Value = this.dimension2DfSlider.Value;
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    size.X.Value = this.dimension1DfSlider.Value;
                    size.Y.Value = 0.0;
                    size.Z.Value = this.dimension2DfSlider.Value;
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    size.X.Value = this.dimension1DfSlider.Value;
                    size.Y.Value = this.dimension2DfSlider.Value;
                    size.Z.Value = 0.0;
                    break;
            }
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Size", size }
            };
            m_CurrentCommand = "UpdateSize";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireDiffuserCenterPointChanged()
        {
            // Uses the same slider-to-pair order as fireSDCenterPositionChanged, following the
            // axis mapping set in loadDiffuserInputControls.
            PairComm position = new PairComm();
            position.X.Value = this.center1DfSlider.Value;
            position.Y.Value = this.center2DfSlider.Value;
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "Position", position }
            };
            this.m_CurrentCommand = "UpdatePosition";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireDiffuserPercentageOpeningChanged()
        {
            // NumericUpDown yields a decimal, and Convert.ToInt32 rounds it to the nearest integer
            // with halves going to the even neighbour, so 12.5 would send 12.
            var perc = Convert.ToInt32(this.diffuserPercentageOpening.Value);
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", treeHierarchy.SelectedNode.Name },
                { "PercentageOpening", perc }
            };
            m_CurrentCommand = "UpdatePercentageOpening";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireAddDuct()
        {
            // The new duct attaches to the selected node on the face chosen in comboBoxDuctFace.
            // That list is rebuilt per object type, and the combo is disabled for diffusers.
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "ParentDuct", this.treeHierarchy.SelectedNode.Name },
        { "SelectedFace", this.comboBoxDuctFace.Text }
      };
            // AddDuct is one of the commands that makes the next loadTree rebuild the tree, so the
            // new node appears.
            this.m_CurrentCommand = "AddDuct";
            CommandEventArgs args =  CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireAddDiffuser()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "ParentDuct", this.treeHierarchy.SelectedNode.Name },
        { "SelectedFace", this.comboBoxDuctFace.Text }
      };
            // As with AddDuct, recording this command forces the next loadTree to rebuild.
            this.m_CurrentCommand = "AddDiffuser";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireRemoveSelectedObject()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "SelectedObject", this.treeHierarchy.SelectedNode.Name }
      };
            // RemoveObject also forces a rebuild. Without it, the cached tree would still hold the
            // removed node.
            this.m_CurrentCommand = "RemoveObject";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireRenameObject()
        {
            // The typed text is passed through ViewBase.paraAllignedName and written back to the
            // control before sending, so the name sent and the name shown match.
            this.renamingControl.Text = ViewBase.paraAllignedName(this.renamingControl.Text);
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "SelectedObject", this.treeHierarchy.SelectedNode.Name },
        { "NewName", this.renamingControl.Text }
      };
            // RenameObject forces a tree rebuild on the next reload, which is how the node text
            // picks up the new name.
            this.m_CurrentCommand = "RenameObject";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireRestoreDuctSystem()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "SelectedObject", this.treeHierarchy.SelectedNode.Name }
      };
            // Sent by the Close button before the form closes, while the selected node can still
            // be read.
            this.m_CurrentCommand = "RestoreDuctSystem";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireApplyModifications()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "SelectedObject", this.treeHierarchy.SelectedNode.Name }
      };
            // Sent by the Apply button, which differs from Close only in this command name.
            this.m_CurrentCommand = "ApplyModifications";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireExtendToNextObject()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "SelectedObject", this.treeHierarchy.SelectedNode.Name }
      };
            // Both Smart Length buttons share this command, and the selected node's ID identifies
            // the duct.
            this.m_CurrentCommand = "ExtendToNextObject";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// Unit changes carry only the unit text, with no SelectedObject. The main-duct, sub-duct
        /// and diffuser combos each send the same UpdateUnit command.
        /// </summary>
        private void fireMDUnitChanged()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "CurrentUnit", this.comboMDPreferedUnit.Text }
      };
            this.m_CurrentCommand = "UpdateUnit";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireSDUnitChanged()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "CurrentUnit", this.comboSDPreferedUnit.Text }
      };
            this.m_CurrentCommand = "UpdateUnit";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void fireDDUnitChanged()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
        { "CurrentUnit", this.comboDDPreferedUnit.Text }
      };
            this.m_CurrentCommand = "UpdateUnit";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        private void buttonClose_Click(object sender, EventArgs e)
        {
            // The restore command goes out before the form closes.
            this.fireRestoreDuctSystem();
            this.Close();
        }

        private void buttonApply_Click(object sender, EventArgs e)
        {
            this.fireApplyModifications();
            this.Close();
        }

        private void mdCBAxis_SelectedIndexChanged(object sender, EventArgs e)
        {
            // Indexes 0, 1 and 2 match the combo's X, Y and Z items in order. Any other index,
            // such as -1 with no selection, leaves the axis unchanged but still sends UpdateAxis.
            switch (this.mdCBAxis.SelectedIndex)
            {
                case 0:
                    m_viewData.Axis = Axis.X;
                    break;
                case 1:
                    m_viewData.Axis = Axis.Y;
                    break;
                case 2:
                    m_viewData.Axis = Axis.Z;
                    break;
            }
            this.fireMDAxisChanged();
        }

        private void startXMDSlider_OnValueChanged(double changedValue)
        {
            // Each start slider resends the whole start point, not just its own coordinate.
            this.fireMDStartPositionChanged();
        }

        private void startYMDSlider_OnValueChanged(double changedValue)
        {
            this.fireMDStartPositionChanged();
        }

        private void startZMDSlider_OnValueChanged(double changedValue)
        {
            this.fireMDStartPositionChanged();
        }

        private void dimension1MDSlider_OnValueChanged(double changedValue)
        {
            // Each size slider resends the whole size triplet, rebuilt from all three sliders and
            // the current axis.
            this.fireMDSizeChanged();
        }

        private void dimension2MDSlider_OnValueChanged(double changedValue)
        {
            this.fireMDSizeChanged();
        }

        private void lengthMDSlider_OnValueChanged(double changedValue)
        {
            this.fireMDSizeChanged();
        }

        private void comboMDPreferedUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireMDUnitChanged();
        }

        private void center1SDSlider_OnValueChanged(double changedValue)
        {
            // Either center slider resends both centers.
            this.fireSDCenterPositionChanged();
        }

        private void center2SDSlider_OnValueChanged(double changedValue)
        {
            this.fireSDCenterPositionChanged();
        }

        private void dimension1SDSlider_OnValueChanged(double changedValue)
        {
            this.fireSDSizeChanged();
        }

        private void dimension2SDSlider_OnValueChanged(double changedValue)
        {
            this.fireSDSizeChanged();
        }

        private void lengthSDSlider_OnValueChanged(double changedValue)
        {
            this.fireSDSizeChanged();
        }

        private void sdCBDirection_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireSDLengthDirectionChanged();
        }

        /// <summary>
        /// Click is used rather than CheckedChanged, so setting Checked from the view data in
        /// loadSubDuctInputControls sends nothing.
        /// </summary>
        private void checkBoxLock_Click(object sender, EventArgs e)
        {
            this.fireSDLockStateChanged();
        }

        private void checkBoxConnectedDuct_Click(object sender, EventArgs e)
        {
            this.fireSDConnectedStateChanged();
        }

        private void comboSDPreferedUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireSDUnitChanged();
        }

        private void center1DfSlider_OnValueChanged(double changedValue)
        {
            this.fireDiffuserCenterPointChanged();
        }

        private void center2DfSlider_OnValueChanged(double changedValue)
        {
            this.fireDiffuserCenterPointChanged();
        }

        private void dimension1DfSlider_OnValueChanged(double changedValue)
        {
            // Either diffuser dimension slider resends the full size, with the axis component as
            // 0.
            this.fireDiffuserSizeChanged();
        }

        private void dimension2DfSlider_OnValueChanged(double changedValue)
        {
            this.fireDiffuserSizeChanged();
        }

        private void diffuserPercentageOpening_ValueChanged(object sender, EventArgs e)
        {
            this.fireDiffuserPercentageOpeningChanged();
        }

        private void comboDDPreferedUnit_SelectedIndexChanged(object sender, EventArgs e)
        {
            this.fireDDUnitChanged();
        }

        /// <summary>
        /// Each name committed in the renaming control goes straight to fireRenameObject, which may
        /// rewrite the text before sending.
        /// </summary>
        private void renamingControl_OnValueChanged(string changedValue)
        {
            fireRenameObject();
        }

        private void buttonAddSubDuct_Click(object sender, EventArgs e)
        {
            this.fireAddDuct();
        }

        private void buttonAddDiffuser_Click(object sender, EventArgs e)
        {
            this.fireAddDiffuser();
        }

        private void buttonRemoveSelectedObject_Click(object sender, EventArgs e)
        {
            this.fireRemoveSelectedObject();
        }

        private void treeHierarchy_AfterSelect(object sender, TreeViewEventArgs e)
        {
            // The previous node gets the tree's own background back before the new one is marked,
            // so only one node carries the SkyBlue highlight.
            if (m_lastSelectedNode != null)
                m_lastSelectedNode.BackColor = treeHierarchy.BackColor;
            this.m_lastSelectedNode = e.Node;
            this.m_lastSelectedNode.BackColor = Color.SkyBlue;
            this.treeHierarchy.SelectedNode = e.Node;
            // Tag was set in loadTree. An unknown tag leaves the panels as they are and sends
            // nothing.
            switch (e.Node.Tag.ToString())
            {
                case "MainDuct":
                    this.showMainDuctInputControls();
                    break;
                case "SubDuct":
                    this.showSubDuctInputControls();
                    break;
                case "Diffuser":
                    this.showDiffuserInputControls();
                    break;
            }
        }

        /// <summary>
        /// The three property panels sit at the same spot in the tab page, so each show method
        /// hides the other two before showing its own and then reports the selection with
        /// ObjectSelected.
        /// </summary>
        private void showDiffuserInputControls()
        {
            this.mainDuctProperties.Hide();
            subDuctProperties.Hide();
            this.diffuserProperties.Show();
            this.fireObjectSelectionChanged();
        }

        private void showSubDuctInputControls()
        {
            this.mainDuctProperties.Hide();
            subDuctProperties.Show();
            this.diffuserProperties.Hide();
            this.fireObjectSelectionChanged();
        }

        private void showMainDuctInputControls()
        {
            this.mainDuctProperties.Show();
            subDuctProperties.Hide();
            this.diffuserProperties.Hide();
            this.fireObjectSelectionChanged();
        }

        /// <summary>
        /// ObjectSelected is not a structural command, so a reload after it keeps the cached tree
        /// and only refills the controls.
        /// </summary>
        private void fireObjectSelectionChanged()
        {
            Dictionary<string, object> dictionary = new Dictionary<string, object>() {
                { "SelectedObject", this.treeHierarchy.SelectedNode.Name }
            };
            m_CurrentCommand = "ObjectSelected";
            CommandEventArgs args = CreateCommandEventArgs(m_CurrentCommand, dictionary);
            FireViewPropertyChanged(this, args);
        }

        /// <summary>
        /// The start sliders get separate visible and allowed ranges from the four movement-limit
        /// triplets, while the size sliders get allowed ranges equal to their visible ones. Ranges
        /// are set before each SetValue, so each value is placed against the object's limits rather
        /// than the designer's 0 to 100.
        /// </summary>
        private void loadMainDuctInputControls()
        {
            // Assigning Text selects the matching item of the fixed unit list. The handlers are
            // unhooked, so no UpdateUnit is sent.
            this.comboMDPreferedUnit.Text = this.m_viewData.Unit;

            this.startXMDSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
            this.startYMDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
            this.startZMDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
            this.startXMDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
            this.startYMDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;
            this.startZMDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

            this.startXMDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
            this.startYMDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
            this.startZMDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
            this.startXMDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
            this.startYMDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;
            this.startZMDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

            this.startXMDSlider.SetValue(m_viewData.CurrentPosition.X.Value);
            this.startYMDSlider.SetValue(m_viewData.CurrentPosition.Y.Value);
            this.startZMDSlider.SetValue(m_viewData.CurrentPosition.Z.Value);

            string[] items = new string[]
            {
                    "X-Max", "X-Min", "Y-Max", "Y-Min", "Z-Max", "Z-Min"
            };
            // The main duct offers all six faces for new children, with X-Max preselected.
            this.comboBoxDuctFace.Items.Clear();
            this.comboBoxDuctFace.Items.AddRange(items);
            this.comboBoxDuctFace.SelectedIndex = 0;
            // The axis decides which size component the length slider shows and what the dimension
            // labels read; for Axis.X, the length is the X size and the dimensions are Y and Z.
            // Only X, Y and Z are handled, so a negative axis leaves the size sliders and axis
            // combo as they were.
            switch (this.m_viewData.Axis)
            {
                case Axis.X:
                    // Setting SelectedIndex while unhooked moves the combo to the model's axis
                    // without raising UpdateAxis.
                    this.mdCBAxis.SelectedIndex = 0;

                    this.dimension1MDSlider.Label = "Dimension Y :";
                    this.dimension2MDSlider.Label = "Dimension Z :";
                    this.lengthMDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension1MDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension2MDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.lengthMDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension1MDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.dimension2MDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthMDSlider.AllowedMinimum = this.lengthMDSlider.VisibleMinimum;
                    this.dimension1MDSlider.AllowedMinimum = this.dimension1MDSlider.VisibleMinimum;
                    this.dimension2MDSlider.AllowedMinimum = this.dimension2MDSlider.VisibleMinimum;
                    this.lengthMDSlider.AllowedMaximum = this.lengthMDSlider.VisibleMaximum;
                    this.dimension1MDSlider.AllowedMaximum = this.dimension1MDSlider.VisibleMaximum;
                    this.dimension2MDSlider.AllowedMaximum = this.dimension2MDSlider.VisibleMaximum;

                    this.lengthMDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension1MDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.dimension2MDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Y:
                    this.mdCBAxis.SelectedIndex = 1;

                    this.dimension1MDSlider.Label = "Dimension X :";
                    this.dimension2MDSlider.Label = "Dimension Z :";
                    this.dimension1MDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.lengthMDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension2MDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1MDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.lengthMDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.dimension2MDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthMDSlider.AllowedMinimum = this.lengthMDSlider.VisibleMinimum;
                    this.dimension1MDSlider.AllowedMinimum = this.dimension1MDSlider.VisibleMinimum;
                    this.dimension2MDSlider.AllowedMinimum = this.dimension2MDSlider.VisibleMinimum;
                    this.lengthMDSlider.AllowedMaximum = this.lengthMDSlider.VisibleMaximum;
                    this.dimension1MDSlider.AllowedMaximum = this.dimension1MDSlider.VisibleMaximum;
                    this.dimension2MDSlider.AllowedMaximum = this.dimension2MDSlider.VisibleMaximum;

                    this.dimension1MDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.lengthMDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.dimension2MDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Z:
                    this.mdCBAxis.SelectedIndex = 2;

                    this.dimension1MDSlider.Label = "Dimension X :";
                    this.dimension2MDSlider.Label = "Dimension Y :";
                    this.dimension1MDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension2MDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.lengthMDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1MDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension2MDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.lengthMDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthMDSlider.AllowedMinimum = this.lengthMDSlider.VisibleMinimum;
                    this.dimension1MDSlider.AllowedMinimum = this.dimension1MDSlider.VisibleMinimum;
                    this.dimension2MDSlider.AllowedMinimum = this.dimension2MDSlider.VisibleMinimum;
                    this.lengthMDSlider.AllowedMaximum = this.lengthMDSlider.VisibleMaximum;
                    this.dimension1MDSlider.AllowedMaximum = this.dimension1MDSlider.VisibleMaximum;
                    this.dimension2MDSlider.AllowedMaximum = this.dimension2MDSlider.VisibleMaximum;

                    this.dimension1MDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension2MDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.lengthMDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    break;
            }
            // Enablement runs last, once the panel's values are in place.
            this.setControlsEnability("MainDuct");
        }

        /// <summary>
        /// Unlike the main duct, each negative axis is handled together with its positive one, and
        /// the sign goes to the direction combo.
        /// </summary>
        private void loadSubDuctInputControls()
        {
            this.comboSDPreferedUnit.Text = this.m_viewData.Unit;
            this.checkBoxLock.Checked = this.m_viewData.LockState;
            // The connect check box is usable only when CanConnect is true, and Update Connection
            // only while the duct is connected.
            this.checkBoxConnectedDuct.Enabled = this.m_viewData.CanConnect;
            this.checkBoxConnectedDuct.Checked = this.m_viewData.ConnectedState;
            this.buttonUpdateConnection.Enabled = this.m_viewData.ConnectedState;
            string[] items = new string[]
            {
                "X-Max",
                "X-Min",
                "Y-Max",
                "Y-Min",
                "Z-Max",
                "Z-Min"
            };
            this.comboBoxDuctFace.Items.Clear();
            this.comboBoxDuctFace.Items.AddRange(items);
            // The face named by ConnectedFace is dropped so it cannot be picked for a new child.
            // For example, with ConnectedFace Y-Min the list holds five faces with X-Max selected;
            // a value matching no face leaves all six.
            if (this.comboBoxDuctFace.Items.Contains(this.m_viewData.ConnectedFace))
                this.comboBoxDuctFace.Items.Remove(this.m_viewData.ConnectedFace);
            // Index 0 always exists, because at most one of the six items is removed.
            this.comboBoxDuctFace.SelectedIndex = 0;
            switch (this.m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    this.center1SDSlider.Label = "Center Y :";
                    this.center2SDSlider.Label = "Center Z :";
                    this.dimension1SDSlider.Label = "Dimension Y :";
                    this.dimension2SDSlider.Label = "Dimension Z :";
                    // The center sliders take the two cross-axis movement limits, here Y and Z. As
                    // with the main duct's start sliders, their visible and allowed ranges come
                    // from separate triplets.
                    this.center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    this.center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    this.center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;
                    this.center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    this.center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    this.center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    this.center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;
                    this.center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    // Set the values of center 1 and center 2 sliders according to loaded viewdata
                    this.center1SDSlider.SetValue(m_viewData.CurrentPosition.Y.Value);
                    this.center2SDSlider.SetValue(m_viewData.CurrentPosition.Z.Value);

                    this.lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthSDSlider.AllowedMinimum = this.lengthSDSlider.VisibleMinimum;
                    this.dimension1SDSlider.AllowedMinimum = this.dimension1SDSlider.VisibleMinimum;
                    this.dimension2SDSlider.AllowedMinimum = this.dimension2SDSlider.VisibleMinimum;
                    this.lengthSDSlider.AllowedMaximum = this.lengthSDSlider.VisibleMaximum;
                    this.dimension1SDSlider.AllowedMaximum = this.dimension1SDSlider.VisibleMaximum;
                    this.dimension2SDSlider.AllowedMaximum = this.dimension2SDSlider.VisibleMaximum;

                    this.lengthSDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension1SDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.dimension2SDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    // Axis.X shows Positive and Axis.NEG_X Negative. fireSDSizeChanged and
                    // fireSDLengthDirectionChanged send this text back.
                    this.sdCBDirection.Text = (this.m_viewData.Axis == Axis.X ? "Positive" : "Negative");
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    this.center1SDSlider.Label = "Center X :";
                    this.center2SDSlider.Label = "Center Z :";
                    this.dimension1SDSlider.Label = "Dimension X :";
                    this.dimension2SDSlider.Label = "Dimension Z :";

                    this.center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    this.center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    this.center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    this.center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    this.center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    this.center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    this.center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    this.center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    // Set the values of center 1 and center 2 sliders according to loaded viewdata
                    this.center1SDSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    this.center2SDSlider.SetValue(m_viewData.CurrentPosition.Z.Value);

                    this.dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthSDSlider.AllowedMinimum = this.lengthSDSlider.VisibleMinimum;
                    this.dimension1SDSlider.AllowedMinimum = this.dimension1SDSlider.VisibleMinimum;
                    this.dimension2SDSlider.AllowedMinimum = this.dimension2SDSlider.VisibleMinimum;
                    this.lengthSDSlider.AllowedMaximum = this.lengthSDSlider.VisibleMaximum;
                    this.dimension1SDSlider.AllowedMaximum = this.dimension1SDSlider.VisibleMaximum;
                    this.dimension2SDSlider.AllowedMaximum = this.dimension2SDSlider.VisibleMaximum;

                    this.dimension1SDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.lengthSDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.dimension2SDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    this.sdCBDirection.Text = (this.m_viewData.Axis == Axis.Y ? "Positive" : "Negative");
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    this.center1SDSlider.Label = "Center X :";
                    this.center2SDSlider.Label = "Center Y :";
                    this.dimension1SDSlider.Label = "Dimension X :";
                    this.dimension2SDSlider.Label = "Dimension Y :";

                    this.center1SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    this.center2SDSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    this.center1SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    this.center2SDSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;

                    this.center1SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    this.center2SDSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    this.center1SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    this.center2SDSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;

                    // Set the values of center 1 and center 2 sliders according to loaded viewdata
                    this.center1SDSlider.SetValue(m_viewData.CurrentPosition.X.Value);
                    this.center2SDSlider.SetValue(m_viewData.CurrentPosition.Y.Value);

                    this.dimension1SDSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension2SDSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.lengthSDSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1SDSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension2SDSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.lengthSDSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.lengthSDSlider.AllowedMinimum = this.lengthSDSlider.VisibleMinimum;
                    this.dimension1SDSlider.AllowedMinimum = this.dimension1SDSlider.VisibleMinimum;
                    this.dimension2SDSlider.AllowedMinimum = this.dimension2SDSlider.VisibleMinimum;
                    this.lengthSDSlider.AllowedMaximum = this.lengthSDSlider.VisibleMaximum;
                    this.dimension1SDSlider.AllowedMaximum = this.dimension1SDSlider.VisibleMaximum;
                    this.dimension2SDSlider.AllowedMaximum = this.dimension2SDSlider.VisibleMaximum;

                    this.dimension1SDSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension2SDSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.lengthSDSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    this.sdCBDirection.Text = (this.m_viewData.Axis == Axis.Z ? "Positive" : "Negative");
                    break;
            }
            // Runs after the lock and connection check boxes are set, because the sub-duct rules
            // in setControlsEnability read their states.
            this.setControlsEnability("SubDuct");
        }

        /// <summary>
        /// Fills two centers and two dimensions across the axis, with no length slider, plus the
        /// percentage opening.
        /// </summary>
        private void loadDiffuserInputControls()
        {
            this.comboDDPreferedUnit.Text = this.m_viewData.Unit;
            // The designer leaves NumericUpDown at its default range of 0 to 100, and a value
            // outside it throws ArgumentOutOfRangeException, which reloadData wraps as invalid
            // input.
            this.diffuserPercentageOpening.Value = new decimal(this.m_viewData.DiffuserPercentageOpening);
            switch (this.m_viewData.Axis)
            {
                case Axis.X:
                case Axis.NEG_X:
                    this.center1DfSlider.Label = "Center Y :";
                    this.center2DfSlider.Label = "Center Z :";
                    this.dimension1DfSlider.Label = "Dimension Y :";
                    this.dimension2DfSlider.Label = "Dimension Z :";

                    this.center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    this.center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    this.center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;
                    this.center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    this.center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    this.center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    this.center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;
                    this.center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    // For the X axes, center 1 and center 2 hold the Y and Z positions, in line
                    // with their labels.
                    this.center1DfSlider.SetValue(this.m_viewData.CurrentPosition.Y.Value);
                    this.center2DfSlider.SetValue(this.m_viewData.CurrentPosition.Z.Value);

                    // The dimension sliders skip the axis component, matching
                    // fireDiffuserSizeChanged, which sends that component as 0.
                    this.dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;
                    this.dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.dimension1DfSlider.AllowedMinimum = this.dimension1DfSlider.VisibleMinimum;
                    this.dimension2DfSlider.AllowedMinimum = this.dimension2DfSlider.VisibleMinimum;
                    this.dimension1DfSlider.AllowedMaximum = this.dimension1DfSlider.VisibleMaximum;
                    this.dimension2DfSlider.AllowedMaximum = this.dimension2DfSlider.VisibleMaximum;

                    this.dimension1DfSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    this.dimension2DfSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Y:
                case Axis.NEG_Y:
                    this.center1DfSlider.Label = "Center X :";
                    this.center2DfSlider.Label = "Center Z :";
                    this.dimension1DfSlider.Label = "Dimension X :";
                    this.dimension2DfSlider.Label = "Dimension Z :";

                    this.center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    this.center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Z.Value;
                    this.center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    this.center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Z.Value;

                    this.center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    this.center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Z.Value;
                    this.center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    this.center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Z.Value;

                    this.center1DfSlider.SetValue(this.m_viewData.CurrentPosition.X.Value);
                    this.center2DfSlider.SetValue(this.m_viewData.CurrentPosition.Z.Value);

                    this.dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Z.Value;
                    this.dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Z.Value;

                    this.dimension1DfSlider.AllowedMinimum = this.dimension1DfSlider.VisibleMinimum;
                    this.dimension2DfSlider.AllowedMinimum = this.dimension2DfSlider.VisibleMinimum;
                    this.dimension1DfSlider.AllowedMaximum = this.dimension1DfSlider.VisibleMaximum;
                    this.dimension2DfSlider.AllowedMaximum = this.dimension2DfSlider.VisibleMaximum;

                    this.dimension1DfSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension2DfSlider.SetValue(this.m_viewData.CurrentSize.Z.Value);
                    break;
                case Axis.Z:
                case Axis.NEG_Z:
                    this.center1DfSlider.Label = "Center X :";
                    this.center2DfSlider.Label = "Center Y :";
                    this.dimension1DfSlider.Label = "Dimension X :";
                    this.dimension2DfSlider.Label = "Dimension Y :";

                    this.center1DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.X.Value;
                    this.center2DfSlider.VisibleMinimum = m_viewData.MinMovementLimit.Y.Value;
                    this.center1DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.X.Value;
                    this.center2DfSlider.VisibleMaximum = m_viewData.MaxMovementLimit.Y.Value;

                    this.center1DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.X.Value;
                    this.center2DfSlider.AllowedMinimum = m_viewData.AllowedMinMovementLimit.Y.Value;
                    this.center1DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.X.Value;
                    this.center2DfSlider.AllowedMaximum = m_viewData.AllowedMaxMovementLimit.Y.Value;

                    this.center1DfSlider.SetValue(this.m_viewData.CurrentPosition.X.Value);
                    this.center2DfSlider.SetValue(this.m_viewData.CurrentPosition.Y.Value);

                    this.dimension1DfSlider.VisibleMinimum = m_viewData.MinimumSize.X.Value;
                    this.dimension2DfSlider.VisibleMinimum = m_viewData.MinimumSize.Y.Value;
                    this.dimension1DfSlider.VisibleMaximum = m_viewData.MaximumSize.X.Value;
                    this.dimension2DfSlider.VisibleMaximum = m_viewData.MaximumSize.Y.Value;

                    this.dimension1DfSlider.AllowedMinimum = this.dimension1DfSlider.VisibleMinimum;
                    this.dimension2DfSlider.AllowedMinimum = this.dimension2DfSlider.VisibleMinimum;
                    this.dimension1DfSlider.AllowedMaximum = this.dimension1DfSlider.VisibleMaximum;
                    this.dimension2DfSlider.AllowedMaximum = this.dimension2DfSlider.VisibleMaximum;

                    this.dimension1DfSlider.SetValue(this.m_viewData.CurrentSize.X.Value);
                    this.dimension2DfSlider.SetValue(this.m_viewData.CurrentSize.Y.Value);
                    break;
            }
            this.setControlsEnability("Diffuser");
        }

        /// <summary>
        /// Each case sets the remove button, both add buttons and the face combo, so switching
        /// object types never leaves an earlier type's state on them.
        /// </summary>
        private void setControlsEnability(string objectType)
        {
            switch (objectType)
            {
                case "MainDuct":
                    // The main duct is the tree's root and cannot be removed, but children can be
                    // added to it.
                    this.buttonRemoveSelectedObject.Enabled = false;
                    this.buttonAddSubDuct.Enabled = true;
                    this.buttonAddDiffuser.Enabled = true;

                    this.comboBoxDuctFace.Enabled = true;
                    break;
                case "SubDuct":
                    this.buttonRemoveSelectedObject.Enabled = true;
                    this.buttonAddSubDuct.Enabled = true;
                    this.buttonAddDiffuser.Enabled = true;

                    this.comboBoxDuctFace.Enabled = true;
                    // Later assignments override earlier ones. A locked sub duct ends with its
                    // sliders, direction, Smart Length, face combo and add and remove buttons
                    // disabled, while an unlocked one keeps them enabled. A connected duct also
                    // disables the lock box itself.
                    this.checkBoxLock.Enabled = !this.checkBoxConnectedDuct.Checked;
                    this.center1SDSlider.Enabled = !this.checkBoxLock.Checked;
                    this.center2SDSlider.Enabled = !this.checkBoxLock.Checked;
                    this.dimension1SDSlider.Enabled = !this.checkBoxLock.Checked;
                    this.dimension2SDSlider.Enabled = !this.checkBoxLock.Checked;
                    this.lengthSDSlider.Enabled = !this.checkBoxLock.Checked;
                    this.sdCBDirection.Enabled = !this.checkBoxLock.Checked;
                    this.buttonSDExtendToNextObject.Enabled = !this.checkBoxLock.Checked;

                    this.comboBoxDuctFace.Enabled = !this.checkBoxLock.Checked;
                    this.buttonAddSubDuct.Enabled = !this.checkBoxLock.Checked;
                    this.buttonAddDiffuser.Enabled = !this.checkBoxLock.Checked;
                    this.buttonRemoveSelectedObject.Enabled = !this.checkBoxLock.Checked;

                    break;
                case "Diffuser":
                    // A diffuser can be removed but takes no children, so adding and face
                    // selection are switched off.
                    this.buttonRemoveSelectedObject.Enabled = true;
                    this.buttonAddSubDuct.Enabled = false;
                    this.buttonAddDiffuser.Enabled = false;
                    this.comboBoxDuctFace.Enabled = false;
                    break;
            }
        }

        private void buttonMDExtendToNextObject_Click(object sender, EventArgs e)
        {
            this.fireExtendToNextObject();
        }

        private void buttonSDExtendToNextObject_Click(object sender, EventArgs e)
        {
            this.fireExtendToNextObject();
        }

        private void DuctDesignerView_FormClosing(object sender, FormClosingEventArgs e)
        {

        }

        /// <summary>
        /// Resends the current connected flag without the user toggling the check box.
        /// </summary>
        private void buttonSDUpdateConnection_Click(object sender, EventArgs e)
        {
            fireSDConnectedStateChanged();
        }

        private void linkLabel1_LinkClicked(object sender, LinkLabelLinkClickedEventArgs e)
        {
            // Hands a fixed tutorial address to the shared file utility to open.
            Welvoro.Comm.Utils.FileUtilities.OpenWithDesktop("https://docs.example/training-material/duct-designer-overview/");
        }


        protected override void Dispose(bool disposing)
        {
            // InitializeComponent never assigns components, so it stays null and this check skips
            // it. The base call still releases the form and its child controls.
            if (disposing && this.components != null)
                this.components.Dispose();
            base.Dispose(disposing);
        }

        /// <summary>
        /// Builds the fixed-size dialog. The tree sits on the left; one tab page holds the renaming
        /// control and the three property panels stacked at one location; the add and remove group
        /// sits below, with Apply and Close at the bottom. Buttons, both check boxes, the direction
        /// combo and the link are wired here for the form's lifetime; the other input handlers are
        /// left to connectComponents. Sliders start with 0 to 100 ranges, which loading overwrites.
        /// The direction combo and its label are created hidden. With no control box, Apply and
        /// Close are the way out.
        /// </summary>
        private void InitializeComponent()
        {
            this.treeHierarchy = new System.Windows.Forms.TreeView();
            this.groupBox13 = new System.Windows.Forms.GroupBox();
            this.panel2 = new System.Windows.Forms.Panel();
            this.comboBoxDuctFace = new System.Windows.Forms.ComboBox();
            this.label22 = new System.Windows.Forms.Label();
            this.buttonAddSubDuct = new System.Windows.Forms.Button();
            this.buttonRemoveSelectedObject = new System.Windows.Forms.Button();
            this.buttonAddDiffuser = new System.Windows.Forms.Button();
            this.tabControl = new System.Windows.Forms.TabControl();
            this.mainduct = new System.Windows.Forms.TabPage();
            this.renamingControl = new Welvoro.CoolSim.Forms.UserControls.RenamingControl();
            this.subDuctProperties = new System.Windows.Forms.Panel();
            this.tableLayoutPanel2 = new System.Windows.Forms.TableLayoutPanel();
            this.comboSDPreferedUnit = new System.Windows.Forms.ComboBox();
            this.label25 = new System.Windows.Forms.Label();
            this.groupBox6 = new System.Windows.Forms.GroupBox();
            this.buttonUpdateConnection = new System.Windows.Forms.Button();
            this.buttonSDExtendToNextObject = new System.Windows.Forms.Button();
            this.checkBoxConnectedDuct = new System.Windows.Forms.CheckBox();
            this.panel3 = new System.Windows.Forms.Panel();
            this.panel1 = new System.Windows.Forms.Panel();
            this.lengthSDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.checkBoxLock = new System.Windows.Forms.CheckBox();
            this.dimension2SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.sdCBDirection = new System.Windows.Forms.ComboBox();
            this.dimension1SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center2SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center1SDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.sdlDirection = new System.Windows.Forms.Label();
            this.mainDuctProperties = new System.Windows.Forms.Panel();
            this.tableLayoutPanel1 = new System.Windows.Forms.TableLayoutPanel();
            this.comboMDPreferedUnit = new System.Windows.Forms.ComboBox();
            this.label20 = new System.Windows.Forms.Label();
            this.groupBox3 = new System.Windows.Forms.GroupBox();
            this.panel4 = new System.Windows.Forms.Panel();
            this.lengthMDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.dimension2MDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.dimension1MDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.startZMDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.startYMDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.startXMDSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.buttonMDExtendToNextObject = new System.Windows.Forms.Button();
            this.groupBox4 = new System.Windows.Forms.GroupBox();
            this.mdCBAxis = new System.Windows.Forms.ComboBox();
            this.labelMDAxis = new System.Windows.Forms.Label();
            this.diffuserProperties = new System.Windows.Forms.Panel();
            this.groupBox2 = new System.Windows.Forms.GroupBox();
            this.dimension2DfSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.dimension1DfSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center2DfSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.center1DfSlider = new Welvoro.CoolSim.Forms.UserControls.SliderControl();
            this.tableLayoutPanel3 = new System.Windows.Forms.TableLayoutPanel();
            this.comboDDPreferedUnit = new System.Windows.Forms.ComboBox();
            this.label27 = new System.Windows.Forms.Label();
            this.groupBox5 = new System.Windows.Forms.GroupBox();
            this.diffuserPercentageOpening = new System.Windows.Forms.NumericUpDown();
            this.label1 = new System.Windows.Forms.Label();
            this.buttonApply = new System.Windows.Forms.Button();
            this.buttonClose = new System.Windows.Forms.Button();
            this.linkLabel1 = new System.Windows.Forms.LinkLabel();
            this.groupBox13.SuspendLayout();
            this.tabControl.SuspendLayout();
            this.mainduct.SuspendLayout();
            this.subDuctProperties.SuspendLayout();
            this.tableLayoutPanel2.SuspendLayout();
            this.groupBox6.SuspendLayout();
            this.mainDuctProperties.SuspendLayout();
            this.tableLayoutPanel1.SuspendLayout();
            this.groupBox3.SuspendLayout();
            this.groupBox4.SuspendLayout();
            this.diffuserProperties.SuspendLayout();
            this.groupBox2.SuspendLayout();
            this.tableLayoutPanel3.SuspendLayout();
            this.groupBox5.SuspendLayout();
            ((System.ComponentModel.ISupportInitialize)(this.diffuserPercentageOpening)).BeginInit();
            this.SuspendLayout();
            // 
            // treeHierarchy
            // 
            this.treeHierarchy.Font = new System.Drawing.Font("Microsoft Sans Serif", 9F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.treeHierarchy.ItemHeight = 20;
            this.treeHierarchy.Location = new System.Drawing.Point(1, 1);
            this.treeHierarchy.Name = "treeHierarchy";
            this.treeHierarchy.Size = new System.Drawing.Size(217, 420);
            this.treeHierarchy.TabIndex = 8;

            // 
            // groupBox13
            // 
            this.groupBox13.Controls.Add(this.panel2);
            this.groupBox13.Controls.Add(this.comboBoxDuctFace);
            this.groupBox13.Controls.Add(this.label22);
            this.groupBox13.Controls.Add(this.buttonAddSubDuct);
            this.groupBox13.Controls.Add(this.buttonRemoveSelectedObject);
            this.groupBox13.Controls.Add(this.buttonAddDiffuser);
            this.groupBox13.Location = new System.Drawing.Point(220, 324);
            this.groupBox13.Name = "groupBox13";
            this.groupBox13.Size = new System.Drawing.Size(368, 69);
            this.groupBox13.TabIndex = 10;
            this.groupBox13.TabStop = false;
            // 
            // panel2
            // 
            this.panel2.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel2.Location = new System.Drawing.Point(255, 13);
            this.panel2.Name = "panel2";
            this.panel2.Size = new System.Drawing.Size(1, 50);
            this.panel2.TabIndex = 19;
            // 
            // comboBoxDuctFace
            // 
            this.comboBoxDuctFace.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxDuctFace.FormattingEnabled = true;
            this.comboBoxDuctFace.Items.AddRange(new object[] {
            "X-Max",
            "X-Min",
            "Y-Max",
            "Y-Min",
            "Z-Max",
            "Z-Min"});
            this.comboBoxDuctFace.Location = new System.Drawing.Point(125, 13);
            this.comboBoxDuctFace.Name = "comboBoxDuctFace";
            this.comboBoxDuctFace.Size = new System.Drawing.Size(102, 21);
            this.comboBoxDuctFace.TabIndex = 9;
            // 
            // label22
            // 
            this.label22.AutoSize = true;
            this.label22.Location = new System.Drawing.Point(7, 16);
            this.label22.Name = "label22";
            this.label22.Size = new System.Drawing.Size(117, 13);
            this.label22.TabIndex = 8;
            this.label22.Text = "Add Duct / Diffuser on:";
            // 
            // buttonAddSubDuct
            // 
            this.buttonAddSubDuct.Location = new System.Drawing.Point(8, 40);
            this.buttonAddSubDuct.Name = "buttonAddSubDuct";
            this.buttonAddSubDuct.Size = new System.Drawing.Size(102, 23);
            this.buttonAddSubDuct.TabIndex = 1;
            this.buttonAddSubDuct.Text = "Add Sub Duct";
            this.buttonAddSubDuct.UseVisualStyleBackColor = true;
            this.buttonAddSubDuct.Click += new System.EventHandler(this.buttonAddSubDuct_Click);
            // 
            // buttonRemoveSelectedObject
            // 
            this.buttonRemoveSelectedObject.Location = new System.Drawing.Point(262, 40);
            this.buttonRemoveSelectedObject.Name = "buttonRemoveSelectedObject";
            this.buttonRemoveSelectedObject.Size = new System.Drawing.Size(102, 23);
            this.buttonRemoveSelectedObject.TabIndex = 2;
            this.buttonRemoveSelectedObject.Text = "Remove Selected";
            this.buttonRemoveSelectedObject.UseVisualStyleBackColor = true;
            this.buttonRemoveSelectedObject.Click += new System.EventHandler(this.buttonRemoveSelectedObject_Click);
            // 
            // buttonAddDiffuser
            // 
            this.buttonAddDiffuser.Location = new System.Drawing.Point(125, 40);
            this.buttonAddDiffuser.Name = "buttonAddDiffuser";
            this.buttonAddDiffuser.Size = new System.Drawing.Size(102, 23);
            this.buttonAddDiffuser.TabIndex = 3;
            this.buttonAddDiffuser.Text = "Add Diffuser";
            this.buttonAddDiffuser.UseVisualStyleBackColor = true;
            this.buttonAddDiffuser.Click += new System.EventHandler(this.buttonAddDiffuser_Click);
            // 
            // tabControl
            // 
            this.tabControl.Controls.Add(this.mainduct);
            this.tabControl.Location = new System.Drawing.Point(220, 1);
            this.tabControl.Name = "tabControl";
            this.tabControl.SelectedIndex = 0;
            this.tabControl.Size = new System.Drawing.Size(370, 324);
            this.tabControl.TabIndex = 9;
            // 
            // mainduct
            // 
            this.mainduct.Controls.Add(this.renamingControl);
            this.mainduct.Controls.Add(this.subDuctProperties);
            this.mainduct.Controls.Add(this.mainDuctProperties);
            this.mainduct.Controls.Add(this.diffuserProperties);
            this.mainduct.Location = new System.Drawing.Point(4, 22);
            this.mainduct.Name = "mainduct";
            this.mainduct.Padding = new System.Windows.Forms.Padding(3);
            this.mainduct.Size = new System.Drawing.Size(362, 298);
            this.mainduct.TabIndex = 0;
            this.mainduct.Text = "Object Propeties";
            this.mainduct.UseVisualStyleBackColor = true;
            // 
            // renamingControl
            // 
            this.renamingControl.Location = new System.Drawing.Point(7, 7);
            this.renamingControl.Name = "renamingControl";
            this.renamingControl.Size = new System.Drawing.Size(349, 21);
            this.renamingControl.TabIndex = 9;

            // 
            // subDuctProperties
            // 
            this.subDuctProperties.Controls.Add(this.tableLayoutPanel2);
            this.subDuctProperties.Controls.Add(this.groupBox6);
            this.subDuctProperties.Location = new System.Drawing.Point(0, 35);
            this.subDuctProperties.Name = "subDuctProperties";
            this.subDuctProperties.Size = new System.Drawing.Size(360, 236);
            this.subDuctProperties.TabIndex = 8;
            // 
            // tableLayoutPanel2
            // 
            this.tableLayoutPanel2.ColumnCount = 2;
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 44F));
            this.tableLayoutPanel2.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Controls.Add(this.comboSDPreferedUnit, 1, 0);
            this.tableLayoutPanel2.Controls.Add(this.label25, 0, 0);
            this.tableLayoutPanel2.Location = new System.Drawing.Point(7, 1);
            this.tableLayoutPanel2.Name = "tableLayoutPanel2";
            this.tableLayoutPanel2.RowCount = 1;
            this.tableLayoutPanel2.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100F));
            this.tableLayoutPanel2.Size = new System.Drawing.Size(349, 26);
            this.tableLayoutPanel2.TabIndex = 31;
            // 
            // comboSDPreferedUnit
            // 
            this.comboSDPreferedUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboSDPreferedUnit.FormattingEnabled = true;
            this.comboSDPreferedUnit.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.comboSDPreferedUnit.Location = new System.Drawing.Point(47, 3);
            this.comboSDPreferedUnit.Name = "comboSDPreferedUnit";
            this.comboSDPreferedUnit.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comboSDPreferedUnit.Size = new System.Drawing.Size(58, 21);
            this.comboSDPreferedUnit.TabIndex = 32;
            this.comboSDPreferedUnit.Tag = "";
            // 
            // label25
            // 
            this.label25.Anchor = System.Windows.Forms.AnchorStyles.Top
            | System.Windows.Forms.AnchorStyles.Bottom
            | System.Windows.Forms.AnchorStyles.Left;
            this.label25.AutoSize = true;
            this.label25.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label25.Location = new System.Drawing.Point(3, 0);
            this.label25.Name = "label25";
            this.label25.Size = new System.Drawing.Size(35, 26);
            this.label25.TabIndex = 28;
            this.label25.Text = "Unit : ";
            this.label25.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBox6
            // 
            this.groupBox6.Controls.Add(this.buttonUpdateConnection);
            this.groupBox6.Controls.Add(this.buttonSDExtendToNextObject);
            this.groupBox6.Controls.Add(this.checkBoxConnectedDuct);
            this.groupBox6.Controls.Add(this.panel3);
            this.groupBox6.Controls.Add(this.panel1);
            this.groupBox6.Controls.Add(this.lengthSDSlider);
            this.groupBox6.Controls.Add(this.checkBoxLock);
            this.groupBox6.Controls.Add(this.dimension2SDSlider);
            this.groupBox6.Controls.Add(this.sdCBDirection);
            this.groupBox6.Controls.Add(this.dimension1SDSlider);
            this.groupBox6.Controls.Add(this.center2SDSlider);
            this.groupBox6.Controls.Add(this.center1SDSlider);
            this.groupBox6.Controls.Add(this.sdlDirection);
            this.groupBox6.Location = new System.Drawing.Point(7, 28);
            this.groupBox6.Name = "groupBox6";
            this.groupBox6.Size = new System.Drawing.Size(351, 206);
            this.groupBox6.TabIndex = 22;
            this.groupBox6.TabStop = false;
            // 
            // buttonUpdateConnection
            // 
            this.buttonUpdateConnection.Location = new System.Drawing.Point(226, 177);
            this.buttonUpdateConnection.Name = "buttonUpdateConnection";
            this.buttonUpdateConnection.Size = new System.Drawing.Size(121, 25);
            this.buttonUpdateConnection.TabIndex = 65;
            this.buttonUpdateConnection.Text = "Update Connection";
            this.buttonUpdateConnection.UseVisualStyleBackColor = true;
            this.buttonUpdateConnection.Click += new System.EventHandler(this.buttonSDUpdateConnection_Click);
            // 
            // buttonSDExtendToNextObject
            // 
            this.buttonSDExtendToNextObject.Location = new System.Drawing.Point(226, 143);
            this.buttonSDExtendToNextObject.Name = "buttonSDExtendToNextObject";
            this.buttonSDExtendToNextObject.Size = new System.Drawing.Size(121, 25);
            this.buttonSDExtendToNextObject.TabIndex = 18;
            this.buttonSDExtendToNextObject.Text = "Smart Length";
            this.buttonSDExtendToNextObject.UseVisualStyleBackColor = true;
            this.buttonSDExtendToNextObject.Click += new System.EventHandler(this.buttonSDExtendToNextObject_Click);
            // 
            // checkBoxConnectedDuct
            // 
            this.checkBoxConnectedDuct.AutoSize = true;
            this.checkBoxConnectedDuct.Location = new System.Drawing.Point(114, 181);
            this.checkBoxConnectedDuct.Name = "checkBoxConnectedDuct";
            this.checkBoxConnectedDuct.Size = new System.Drawing.Size(106, 17);
            this.checkBoxConnectedDuct.TabIndex = 64;
            this.checkBoxConnectedDuct.Text = "Connecting Duct";
            this.checkBoxConnectedDuct.UseVisualStyleBackColor = true;
            this.checkBoxConnectedDuct.Click += new System.EventHandler(this.checkBoxConnectedDuct_Click);
            // 
            // panel3
            // 
            this.panel3.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel3.Location = new System.Drawing.Point(6, 172);
            this.panel3.Name = "panel3";
            this.panel3.Size = new System.Drawing.Size(341, 1);
            this.panel3.TabIndex = 21;
            // 
            // panel1
            // 
            this.panel1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel1.Location = new System.Drawing.Point(6, 110);
            this.panel1.Name = "panel1";
            this.panel1.Size = new System.Drawing.Size(341, 1);
            this.panel1.TabIndex = 20;
            // 
            // lengthSDSlider
            // 
            this.lengthSDSlider.AllowedMaximum = 100D;
            this.lengthSDSlider.AllowedMinimum = 0D;
            this.lengthSDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.lengthSDSlider.Label = "Length :";
            this.lengthSDSlider.Location = new System.Drawing.Point(2, 114);
            this.lengthSDSlider.Name = "lengthSDSlider";
            this.lengthSDSlider.PercentageBoxVisible = false;
            this.lengthSDSlider.Precision = 5;
            this.lengthSDSlider.Size = new System.Drawing.Size(348, 26);
            this.lengthSDSlider.TabIndex = 61;
            this.lengthSDSlider.Ticks = 100;
            this.lengthSDSlider.VisibleMaximum = 100D;
            this.lengthSDSlider.VisibleMinimum = 0D;
            // 
            // checkBoxLock
            // 
            this.checkBoxLock.AutoSize = true;
            this.checkBoxLock.Location = new System.Drawing.Point(7, 182);
            this.checkBoxLock.Name = "checkBoxLock";
            this.checkBoxLock.Size = new System.Drawing.Size(50, 17);
            this.checkBoxLock.TabIndex = 10;
            this.checkBoxLock.Text = "Lock";
            this.checkBoxLock.UseVisualStyleBackColor = true;
            this.checkBoxLock.Click += new System.EventHandler(this.checkBoxLock_Click);
            // 
            // dimension2SDSlider
            // 
            this.dimension2SDSlider.AllowedMaximum = 100D;
            this.dimension2SDSlider.AllowedMinimum = 0D;
            this.dimension2SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension2SDSlider.Label = "Dimension 2 :";
            this.dimension2SDSlider.Location = new System.Drawing.Point(2, 80);
            this.dimension2SDSlider.Name = "dimension2SDSlider";
            this.dimension2SDSlider.PercentageBoxVisible = false;
            this.dimension2SDSlider.Precision = 5;
            this.dimension2SDSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension2SDSlider.TabIndex = 60;
            this.dimension2SDSlider.Ticks = 100;
            this.dimension2SDSlider.VisibleMaximum = 100D;
            this.dimension2SDSlider.VisibleMinimum = 0D;
            // 
            // sdCBDirection
            // 
            this.sdCBDirection.FormattingEnabled = true;
            this.sdCBDirection.Items.AddRange(new object[] {
            "Positive",
            "Negative"});
            this.sdCBDirection.Location = new System.Drawing.Point(95, 145);
            this.sdCBDirection.Name = "sdCBDirection";
            this.sdCBDirection.Size = new System.Drawing.Size(117, 21);
            this.sdCBDirection.TabIndex = 17;
            this.sdCBDirection.Text = "Positive";
            this.sdCBDirection.Visible = false;
            this.sdCBDirection.SelectedIndexChanged += new System.EventHandler(this.sdCBDirection_SelectedIndexChanged);
            // 
            // dimension1SDSlider
            // 
            this.dimension1SDSlider.AllowedMaximum = 100D;
            this.dimension1SDSlider.AllowedMinimum = 0D;
            this.dimension1SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension1SDSlider.Label = "Dimension 1 :";
            this.dimension1SDSlider.Location = new System.Drawing.Point(2, 56);
            this.dimension1SDSlider.Name = "dimension1SDSlider";
            this.dimension1SDSlider.PercentageBoxVisible = false;
            this.dimension1SDSlider.Precision = 5;
            this.dimension1SDSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension1SDSlider.TabIndex = 59;
            this.dimension1SDSlider.Ticks = 100;
            this.dimension1SDSlider.VisibleMaximum = 100D;
            this.dimension1SDSlider.VisibleMinimum = 0D;
            // 
            // center2SDSlider
            // 
            this.center2SDSlider.AllowedMaximum = 100D;
            this.center2SDSlider.AllowedMinimum = 0D;
            this.center2SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center2SDSlider.Label = "Center 2 :";
            this.center2SDSlider.Location = new System.Drawing.Point(2, 32);
            this.center2SDSlider.Name = "center2SDSlider";
            this.center2SDSlider.PercentageBoxVisible = false;
            this.center2SDSlider.Precision = 5;
            this.center2SDSlider.Size = new System.Drawing.Size(348, 26);
            this.center2SDSlider.TabIndex = 58;
            this.center2SDSlider.Ticks = 100;
            this.center2SDSlider.VisibleMaximum = 100D;
            this.center2SDSlider.VisibleMinimum = 0D;
            // 
            // center1SDSlider
            // 
            this.center1SDSlider.AllowedMaximum = 100D;
            this.center1SDSlider.AllowedMinimum = 0D;
            this.center1SDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center1SDSlider.Label = "Center 1 :";
            this.center1SDSlider.Location = new System.Drawing.Point(2, 8);
            this.center1SDSlider.Name = "center1SDSlider";
            this.center1SDSlider.PercentageBoxVisible = false;
            this.center1SDSlider.Precision = 5;
            this.center1SDSlider.Size = new System.Drawing.Size(348, 26);
            this.center1SDSlider.TabIndex = 57;
            this.center1SDSlider.Ticks = 100;
            this.center1SDSlider.VisibleMaximum = 100D;
            this.center1SDSlider.VisibleMinimum = 0D;
            // 
            // sdlDirection
            // 
            this.sdlDirection.AutoSize = true;
            this.sdlDirection.Location = new System.Drawing.Point(6, 149);
            this.sdlDirection.Name = "sdlDirection";
            this.sdlDirection.Size = new System.Drawing.Size(55, 13);
            this.sdlDirection.TabIndex = 0;
            this.sdlDirection.Text = "Direction :";
            this.sdlDirection.Visible = false;
            // 
            // mainDuctProperties
            // 
            this.mainDuctProperties.Controls.Add(this.tableLayoutPanel1);
            this.mainDuctProperties.Controls.Add(this.groupBox3);
            this.mainDuctProperties.Controls.Add(this.groupBox4);
            this.mainDuctProperties.Location = new System.Drawing.Point(0, 35);
            this.mainDuctProperties.Name = "mainDuctProperties";
            this.mainDuctProperties.Size = new System.Drawing.Size(360, 262);
            this.mainDuctProperties.TabIndex = 8;
            //	
            // tableLayoutPanel1
            // 
            this.tableLayoutPanel1.ColumnCount = 2;
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 10.60172F));
            this.tableLayoutPanel1.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 89.39828F));
            this.tableLayoutPanel1.Controls.Add(this.comboMDPreferedUnit, 1, 0);
            this.tableLayoutPanel1.Controls.Add(this.label20, 0, 0);
            this.tableLayoutPanel1.Location = new System.Drawing.Point(7, 40);
            this.tableLayoutPanel1.Name = "tableLayoutPanel1";
            this.tableLayoutPanel1.RowCount = 1;
            this.tableLayoutPanel1.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel1.Size = new System.Drawing.Size(349, 27);
            this.tableLayoutPanel1.TabIndex = 30;
            // 
            // comboMDPreferedUnit
            // 
            this.comboMDPreferedUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboMDPreferedUnit.FormattingEnabled = true;
            this.comboMDPreferedUnit.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.comboMDPreferedUnit.Location = new System.Drawing.Point(40, 3);
            this.comboMDPreferedUnit.Name = "comboMDPreferedUnit";
            this.comboMDPreferedUnit.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comboMDPreferedUnit.Size = new System.Drawing.Size(57, 21);
            this.comboMDPreferedUnit.TabIndex = 30;
            this.comboMDPreferedUnit.Tag = "";
            // 
            // label20
            // 
            this.label20.Anchor = System.Windows.Forms.AnchorStyles.Top
            | System.Windows.Forms.AnchorStyles.Bottom
            | System.Windows.Forms.AnchorStyles.Left;
            this.label20.AutoSize = true;
            this.label20.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label20.Location = new System.Drawing.Point(3, 0);
            this.label20.Margin = new System.Windows.Forms.Padding(3, 0, 0, 0);
            this.label20.Name = "label20";
            this.label20.Size = new System.Drawing.Size(32, 27);
            this.label20.TabIndex = 28;
            this.label20.Text = "Unit :";
            this.label20.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBox3
            // 
            this.groupBox3.Controls.Add(this.panel4);
            this.groupBox3.Controls.Add(this.lengthMDSlider);
            this.groupBox3.Controls.Add(this.dimension2MDSlider);
            this.groupBox3.Controls.Add(this.dimension1MDSlider);
            this.groupBox3.Controls.Add(this.startZMDSlider);
            this.groupBox3.Controls.Add(this.startYMDSlider);
            this.groupBox3.Controls.Add(this.startXMDSlider);
            this.groupBox3.Controls.Add(this.buttonMDExtendToNextObject);
            this.groupBox3.Location = new System.Drawing.Point(7, 68);
            this.groupBox3.Name = "groupBox3";
            this.groupBox3.Size = new System.Drawing.Size(351, 191);
            this.groupBox3.TabIndex = 19;
            this.groupBox3.TabStop = false;
            // 
            // panel4
            // 
            this.panel4.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle;
            this.panel4.Location = new System.Drawing.Point(6, 134);
            this.panel4.Name = "panel4";
            this.panel4.Size = new System.Drawing.Size(341, 1);
            this.panel4.TabIndex = 22;
            // 
            // lengthMDSlider
            // 
            this.lengthMDSlider.AllowedMaximum = 100D;
            this.lengthMDSlider.AllowedMinimum = 0D;
            this.lengthMDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.lengthMDSlider.Label = "Length :";
            this.lengthMDSlider.Location = new System.Drawing.Point(2, 137);
            this.lengthMDSlider.Name = "lengthMDSlider";
            this.lengthMDSlider.PercentageBoxVisible = false;
            this.lengthMDSlider.Precision = 5;
            this.lengthMDSlider.Size = new System.Drawing.Size(348, 26);
            this.lengthMDSlider.TabIndex = 56;
            this.lengthMDSlider.Ticks = 100;
            this.lengthMDSlider.VisibleMaximum = 100D;
            this.lengthMDSlider.VisibleMinimum = 0D;
            // 
            // dimension2MDSlider
            // 
            this.dimension2MDSlider.AllowedMaximum = 100D;
            this.dimension2MDSlider.AllowedMinimum = 0D;
            this.dimension2MDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension2MDSlider.Label = "Dimension 2 :";
            this.dimension2MDSlider.Location = new System.Drawing.Point(2, 106);
            this.dimension2MDSlider.Name = "dimension2MDSlider";
            this.dimension2MDSlider.PercentageBoxVisible = false;
            this.dimension2MDSlider.Precision = 5;
            this.dimension2MDSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension2MDSlider.TabIndex = 55;
            this.dimension2MDSlider.Ticks = 100;
            this.dimension2MDSlider.VisibleMaximum = 100D;
            this.dimension2MDSlider.VisibleMinimum = 0D;
            // 
            // dimension1MDSlider
            // 
            this.dimension1MDSlider.AllowedMaximum = 100D;
            this.dimension1MDSlider.AllowedMinimum = 0D;
            this.dimension1MDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension1MDSlider.Label = "Dimension 1 :";
            this.dimension1MDSlider.Location = new System.Drawing.Point(2, 82);
            this.dimension1MDSlider.Name = "dimension1MDSlider";
            this.dimension1MDSlider.PercentageBoxVisible = false;
            this.dimension1MDSlider.Precision = 5;
            this.dimension1MDSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension1MDSlider.TabIndex = 54;
            this.dimension1MDSlider.Ticks = 100;
            this.dimension1MDSlider.VisibleMaximum = 100D;
            this.dimension1MDSlider.VisibleMinimum = 0D;
            // 
            // startZMDSlider
            // 
            this.startZMDSlider.AllowedMaximum = 100D;
            this.startZMDSlider.AllowedMinimum = 0D;
            this.startZMDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.startZMDSlider.Label = "Start Z :";
            this.startZMDSlider.Location = new System.Drawing.Point(2, 58);
            this.startZMDSlider.Name = "startZMDSlider";
            this.startZMDSlider.PercentageBoxVisible = false;
            this.startZMDSlider.Precision = 5;
            this.startZMDSlider.Size = new System.Drawing.Size(348, 26);
            this.startZMDSlider.TabIndex = 53;
            this.startZMDSlider.Ticks = 100;
            this.startZMDSlider.VisibleMaximum = 100D;
            this.startZMDSlider.VisibleMinimum = 0D;
            // 
            // startYMDSlider
            // 
            this.startYMDSlider.AllowedMaximum = 100D;
            this.startYMDSlider.AllowedMinimum = 0D;
            this.startYMDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.startYMDSlider.Label = "Start Y :";
            this.startYMDSlider.Location = new System.Drawing.Point(2, 34);
            this.startYMDSlider.Name = "startYMDSlider";
            this.startYMDSlider.PercentageBoxVisible = false;
            this.startYMDSlider.Precision = 5;
            this.startYMDSlider.Size = new System.Drawing.Size(348, 26);
            this.startYMDSlider.TabIndex = 52;
            this.startYMDSlider.Ticks = 100;
            this.startYMDSlider.VisibleMaximum = 100D;
            this.startYMDSlider.VisibleMinimum = 0D;
            // 
            // startXMDSlider
            // 
            this.startXMDSlider.AllowedMaximum = 100D;
            this.startXMDSlider.AllowedMinimum = 0D;
            this.startXMDSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.startXMDSlider.Label = "Start X :";
            this.startXMDSlider.Location = new System.Drawing.Point(2, 10);
            this.startXMDSlider.Name = "startXMDSlider";
            this.startXMDSlider.PercentageBoxVisible = false;
            this.startXMDSlider.Precision = 5;
            this.startXMDSlider.Size = new System.Drawing.Size(348, 26);
            this.startXMDSlider.TabIndex = 51;
            this.startXMDSlider.Ticks = 100;
            this.startXMDSlider.VisibleMaximum = 100D;
            this.startXMDSlider.VisibleMinimum = 0D;
            // 
            // buttonMDExtendToNextObject
            // 
            this.buttonMDExtendToNextObject.Location = new System.Drawing.Point(227, 163);
            this.buttonMDExtendToNextObject.Name = "buttonMDExtendToNextObject";
            this.buttonMDExtendToNextObject.Size = new System.Drawing.Size(121, 25);
            this.buttonMDExtendToNextObject.TabIndex = 17;
            this.buttonMDExtendToNextObject.Text = "Smart Length";
            this.buttonMDExtendToNextObject.UseVisualStyleBackColor = true;
            this.buttonMDExtendToNextObject.Click += new System.EventHandler(this.buttonMDExtendToNextObject_Click);
            // 
            // groupBox4
            // 
            this.groupBox4.Controls.Add(this.mdCBAxis);
            this.groupBox4.Controls.Add(this.labelMDAxis);
            this.groupBox4.Location = new System.Drawing.Point(7, -6);
            this.groupBox4.Name = "groupBox4";
            this.groupBox4.Size = new System.Drawing.Size(351, 41);
            this.groupBox4.TabIndex = 20;
            this.groupBox4.TabStop = false;
            // 
            // mdCBAxis
            // 
            this.mdCBAxis.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.mdCBAxis.FormattingEnabled = true;
            this.mdCBAxis.Items.AddRange(new object[] {
            "X - Axis",
            "Y - Axis",
            "Z - Axis"});
            this.mdCBAxis.Location = new System.Drawing.Point(80, 13);
            this.mdCBAxis.Name = "mdCBAxis";
            this.mdCBAxis.Size = new System.Drawing.Size(266, 21);
            this.mdCBAxis.TabIndex = 1;
            // 
            // labelMDAxis
            // 
            this.labelMDAxis.AutoSize = true;
            this.labelMDAxis.Location = new System.Drawing.Point(7, 16);
            this.labelMDAxis.Name = "labelMDAxis";
            this.labelMDAxis.Size = new System.Drawing.Size(35, 13);
            this.labelMDAxis.TabIndex = 0;
            this.labelMDAxis.Text = "Axis : ";
            // 
            // diffuserProperties
            // 
            this.diffuserProperties.Controls.Add(this.groupBox2);
            this.diffuserProperties.Controls.Add(this.tableLayoutPanel3);
            this.diffuserProperties.Controls.Add(this.groupBox5);
            this.diffuserProperties.Location = new System.Drawing.Point(0, 35);
            this.diffuserProperties.Name = "diffuserProperties";
            this.diffuserProperties.Size = new System.Drawing.Size(359, 177);
            this.diffuserProperties.TabIndex = 8;

            // 
            // groupBox2
            // 
            this.groupBox2.Controls.Add(this.dimension2DfSlider);
            this.groupBox2.Controls.Add(this.dimension1DfSlider);
            this.groupBox2.Controls.Add(this.center2DfSlider);
            this.groupBox2.Controls.Add(this.center1DfSlider);
            this.groupBox2.Location = new System.Drawing.Point(7, 66);
            this.groupBox2.Name = "groupBox2";
            this.groupBox2.Size = new System.Drawing.Size(351, 108);
            this.groupBox2.TabIndex = 21;
            this.groupBox2.TabStop = false;
            // 
            // dimension2DfSlider
            // 
            this.dimension2DfSlider.AllowedMaximum = 100D;
            this.dimension2DfSlider.AllowedMinimum = 0D;
            this.dimension2DfSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension2DfSlider.Label = "Dimension 2 :";
            this.dimension2DfSlider.Location = new System.Drawing.Point(2, 80);
            this.dimension2DfSlider.Name = "dimension2DfSlider";
            this.dimension2DfSlider.PercentageBoxVisible = false;
            this.dimension2DfSlider.Precision = 5;
            this.dimension2DfSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension2DfSlider.TabIndex = 64;
            this.dimension2DfSlider.Ticks = 100;
            this.dimension2DfSlider.VisibleMaximum = 100D;
            this.dimension2DfSlider.VisibleMinimum = 0D;
            // 
            // dimension1DfSlider
            // 
            this.dimension1DfSlider.AllowedMaximum = 100D;
            this.dimension1DfSlider.AllowedMinimum = 0D;
            this.dimension1DfSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.dimension1DfSlider.Label = "Dimension 1 :";
            this.dimension1DfSlider.Location = new System.Drawing.Point(2, 56);
            this.dimension1DfSlider.Name = "dimension1DfSlider";
            this.dimension1DfSlider.PercentageBoxVisible = false;
            this.dimension1DfSlider.Precision = 5;
            this.dimension1DfSlider.Size = new System.Drawing.Size(348, 26);
            this.dimension1DfSlider.TabIndex = 63;
            this.dimension1DfSlider.Ticks = 100;
            this.dimension1DfSlider.VisibleMaximum = 100D;
            this.dimension1DfSlider.VisibleMinimum = 0D;
            // 
            // center2DfSlider
            // 
            this.center2DfSlider.AllowedMaximum = 100D;
            this.center2DfSlider.AllowedMinimum = 0D;
            this.center2DfSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center2DfSlider.Label = "Center 2 :";
            this.center2DfSlider.Location = new System.Drawing.Point(2, 32);
            this.center2DfSlider.Name = "center2DfSlider";
            this.center2DfSlider.PercentageBoxVisible = false;
            this.center2DfSlider.Precision = 5;
            this.center2DfSlider.Size = new System.Drawing.Size(348, 26);
            this.center2DfSlider.TabIndex = 62;
            this.center2DfSlider.Ticks = 100;
            this.center2DfSlider.VisibleMaximum = 100D;
            this.center2DfSlider.VisibleMinimum = 0D;
            // 
            // center1DfSlider
            // 
            this.center1DfSlider.AllowedMaximum = 100D;
            this.center1DfSlider.AllowedMinimum = 0D;
            this.center1DfSlider.Color = System.Drawing.SystemColors.ControlLightLight;
            this.center1DfSlider.Label = "Center 1 :";
            this.center1DfSlider.Location = new System.Drawing.Point(2, 8);
            this.center1DfSlider.Name = "center1DfSlider";
            this.center1DfSlider.PercentageBoxVisible = false;
            this.center1DfSlider.Precision = 5;
            this.center1DfSlider.Size = new System.Drawing.Size(348, 26);
            this.center1DfSlider.TabIndex = 61;
            this.center1DfSlider.Ticks = 100;
            this.center1DfSlider.VisibleMaximum = 100D;
            this.center1DfSlider.VisibleMinimum = 0D;
            // 
            // tableLayoutPanel3
            // 
            this.tableLayoutPanel3.ColumnCount = 2;
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 11.71429F));
            this.tableLayoutPanel3.ColumnStyles.Add(new System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 88.28571F));
            this.tableLayoutPanel3.Controls.Add(this.comboDDPreferedUnit, 0, 0);
            this.tableLayoutPanel3.Controls.Add(this.label27, 0, 0);
            this.tableLayoutPanel3.Location = new System.Drawing.Point(7, 39);
            this.tableLayoutPanel3.Name = "tableLayoutPanel3";
            this.tableLayoutPanel3.RowCount = 1;
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50F));
            this.tableLayoutPanel3.RowStyles.Add(new System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 26F));
            this.tableLayoutPanel3.Size = new System.Drawing.Size(350, 26);
            this.tableLayoutPanel3.TabIndex = 44;
            // 
            // comboDDPreferedUnit
            // 
            this.comboDDPreferedUnit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboDDPreferedUnit.FormattingEnabled = true;
            this.comboDDPreferedUnit.Items.AddRange(new object[] {
            "m",
            "cm",
            "mm",
            "ft",
            "in",
            "U"});
            this.comboDDPreferedUnit.Location = new System.Drawing.Point(44, 3);
            this.comboDDPreferedUnit.Name = "comboDDPreferedUnit";
            this.comboDDPreferedUnit.RightToLeft = System.Windows.Forms.RightToLeft.No;
            this.comboDDPreferedUnit.Size = new System.Drawing.Size(35, 21);
            this.comboDDPreferedUnit.TabIndex = 31;
            this.comboDDPreferedUnit.Tag = "";
            // 
            // label27
            // 
            this.label27.Anchor = System.Windows.Forms.AnchorStyles.Top
            | System.Windows.Forms.AnchorStyles.Bottom
            | System.Windows.Forms.AnchorStyles.Left;
            this.label27.AutoSize = true;
            this.label27.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label27.Location = new System.Drawing.Point(3, 0);
            this.label27.Name = "label27";
            this.label27.Size = new System.Drawing.Size(35, 26);
            this.label27.TabIndex = 28;
            this.label27.Text = "Unit : ";
            this.label27.TextAlign = System.Drawing.ContentAlignment.MiddleRight;
            // 
            // groupBox5
            // 
            this.groupBox5.Controls.Add(this.diffuserPercentageOpening);
            this.groupBox5.Controls.Add(this.label1);
            this.groupBox5.Location = new System.Drawing.Point(7, -6);
            this.groupBox5.Name = "groupBox5";
            this.groupBox5.Size = new System.Drawing.Size(350, 42);
            this.groupBox5.TabIndex = 43;
            this.groupBox5.TabStop = false;
            // 
            // diffuserPercentageOpening
            // 
            this.diffuserPercentageOpening.Location = new System.Drawing.Point(87, 13);
            this.diffuserPercentageOpening.Name = "diffuserPercentageOpening";
            this.diffuserPercentageOpening.Size = new System.Drawing.Size(260, 20);
            this.diffuserPercentageOpening.TabIndex = 41;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Location = new System.Drawing.Point(3, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(78, 13);
            this.label1.TabIndex = 33;
            this.label1.Text = "% Open Area : ";
            // 
            // buttonApply
            // 
            this.buttonApply.Location = new System.Drawing.Point(433, 397);
            this.buttonApply.Name = "buttonApply";
            this.buttonApply.Size = new System.Drawing.Size(75, 23);
            this.buttonApply.TabIndex = 7;
            this.buttonApply.Text = "Apply";
            this.buttonApply.UseVisualStyleBackColor = true;
            this.buttonApply.Click += new System.EventHandler(this.buttonApply_Click);
            // 
            // buttonClose
            // 
            this.buttonClose.Location = new System.Drawing.Point(514, 397);
            this.buttonClose.Name = "buttonClose";
            this.buttonClose.Size = new System.Drawing.Size(75, 23);
            this.buttonClose.TabIndex = 6;
            this.buttonClose.Text = "Close";
            this.buttonClose.UseVisualStyleBackColor = true;
            this.buttonClose.Click += new System.EventHandler(this.buttonClose_Click);
            // 
            // linkLabel1
            // 
            this.linkLabel1.AutoSize = true;
            this.linkLabel1.Location = new System.Drawing.Point(234, 400);
            this.linkLabel1.Name = "linkLabel1";
            this.linkLabel1.Size = new System.Drawing.Size(94, 13);
            this.linkLabel1.TabIndex = 11;
            this.linkLabel1.TabStop = true;
            this.linkLabel1.Text = "View Duct Tutorial";
            this.linkLabel1.LinkClicked += new System.Windows.Forms.LinkLabelLinkClickedEventHandler(this.linkLabel1_LinkClicked);
            // 
            // DuctDesignerView
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(590, 422);
            this.ControlBox = false;
            this.Controls.Add(this.linkLabel1);
            this.Controls.Add(this.treeHierarchy);
            this.Controls.Add(this.groupBox13);
            this.Controls.Add(this.tabControl);
            this.Controls.Add(this.buttonApply);
            this.Controls.Add(this.buttonClose);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "DuctDesignerView";
            this.ShowInTaskbar = false;
            this.Text = "Duct Designer";
            this.FormClosing += new System.Windows.Forms.FormClosingEventHandler(this.DuctDesignerView_FormClosing);
            this.groupBox13.ResumeLayout(false);
            this.groupBox13.PerformLayout();
            this.tabControl.ResumeLayout(false);
            this.mainduct.ResumeLayout(false);
            this.subDuctProperties.ResumeLayout(false);
            this.tableLayoutPanel2.ResumeLayout(false);
            this.tableLayoutPanel2.PerformLayout();
            this.groupBox6.ResumeLayout(false);
            this.groupBox6.PerformLayout();
            this.mainDuctProperties.ResumeLayout(false);
            this.tableLayoutPanel1.ResumeLayout(false);
            this.tableLayoutPanel1.PerformLayout();
            this.groupBox3.ResumeLayout(false);
            this.groupBox4.ResumeLayout(false);
            this.groupBox4.PerformLayout();
            this.diffuserProperties.ResumeLayout(false);
            this.groupBox2.ResumeLayout(false);
            this.tableLayoutPanel3.ResumeLayout(false);
            this.tableLayoutPanel3.PerformLayout();
            this.groupBox5.ResumeLayout(false);
            this.groupBox5.PerformLayout();
            ((System.ComponentModel.ISupportInitialize)(this.diffuserPercentageOpening)).EndInit();
            this.ResumeLayout(false);
            this.PerformLayout();
        }

        /// <summary>
        /// Never assigned in this class, so it stays null and Dispose skips it.
        /// </summary>
        private IContainer components;
        private System.Windows.Forms.TreeView treeHierarchy;
        /// <summary>
        /// The node currently painted SkyBlue. AfterSelect resets its background before marking the
        /// next one.
        /// </summary>
        private TreeNode m_lastSelectedNode;
        /// <summary>
        /// Maps each object ID to its tree node. It is kept across reloads, so loadTree can skip
        /// rebuilding and loadComponents can find the selected node.
        /// </summary>
        private Dictionary<string, TreeNode> m_treeNodes = new Dictionary<string, TreeNode>();
        private Panel subDuctProperties;
        private Label labelMDAxis;
        private ComboBox mdCBAxis;
        private GroupBox groupBox4;
        private GroupBox groupBox13;
        private CheckBox checkBoxLock;
        private ComboBox comboBoxDuctFace;
        private Label label22;
        private Button buttonApply;
        private Button buttonClose;
        private Button buttonAddSubDuct;
        private Button buttonRemoveSelectedObject;
        private Button buttonAddDiffuser;
        private TabControl tabControl;
        private TabPage mainduct;
        private Panel diffuserProperties;
        private GroupBox groupBox5;
        private NumericUpDown diffuserPercentageOpening;
        private Label label1;
        private GroupBox groupBox2;
        private Panel mainDuctProperties;
        private GroupBox groupBox3;
        private Panel panel2;
        private GroupBox groupBox6;
        private ComboBox sdCBDirection;
        private Label sdlDirection;
        private TableLayoutPanel tableLayoutPanel1;
        private Label label20;
        private TableLayoutPanel tableLayoutPanel2;
        private Label label25;
        private TableLayoutPanel tableLayoutPanel3;
        private Label label27;
        private Button buttonMDExtendToNextObject;
        private SliderControl startXMDSlider;
        private SliderControl lengthMDSlider;
        private SliderControl dimension2MDSlider;
        private SliderControl dimension1MDSlider;
        private SliderControl startZMDSlider;
        private SliderControl startYMDSlider;
        private SliderControl dimension2SDSlider;
        private SliderControl dimension1SDSlider;
        private SliderControl center2SDSlider;
        private SliderControl center1SDSlider;
        private Button buttonSDExtendToNextObject;
        private SliderControl lengthSDSlider;
        private SliderControl dimension2DfSlider;
        private SliderControl dimension1DfSlider;
        private SliderControl center2DfSlider;
        private SliderControl center1DfSlider;
        private Panel panel3;
        private Panel panel1;
        private RenamingControl renamingControl;
        private Button buttonUpdateConnection;
        private CheckBox checkBoxConnectedDuct;
        private Panel panel4;
        private ComboBox comboMDPreferedUnit;
        private ComboBox comboDDPreferedUnit;
        private ComboBox comboSDPreferedUnit;
        /// <summary>
        /// Name of the last command sent, starting empty. loadTree reads it to decide whether a
        /// reload must rebuild the tree.
        /// </summary>
        private string m_CurrentCommand = "";
        /// <summary>
        /// Current view data. Both load paths set it and the load and fire methods read it; the
        /// axis combo handler also writes its Axis.
        /// </summary>
        private ViewData m_viewData;
        private LinkLabel linkLabel1;
    }
}
