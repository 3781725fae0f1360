/*
 * A string view spec for a filter control that holds three combo labels and a choices string.
 * FireValueChanged first copies the control's current string into Choices and then defers to the
 * base. RefreshValues walks this spec's tree-node children three levels deep and hands the control
 * a label tree of top labels, their child labels and grandchild labels. That tree step runs only
 * when the control implements IFilterView.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Interfaces;

namespace Welvoro.Comm.Gui.ViewSpecs
{
	public class FilterViewSpec: StringViewSpec, IChoiceView
	{
		string m_comboLabel1;
		string m_comboLabel2;
		string m_comboLabel3;

		[Category("FilterViewSpec")]
		[Description("")]
		[StateProperty(FieldTypes.Text)]
		public string ComboLabel1
		{
		 	get { return m_comboLabel1; }
		 	set { m_comboLabel1 = value; }
		}

		[Category("FilterViewSpec")]
		[Description("")]
		[StateProperty(FieldTypes.Text)]
		public string ComboLabel2
		{
		 	get { return m_comboLabel2; }
		 	set { m_comboLabel2 = value; }
		}

		[Category("FilterViewSpec")]
		[Description("")]
		[StateProperty(FieldTypes.Text)]
		public string ComboLabel3
		{
		 	get { return m_comboLabel3; }
		 	set { m_comboLabel3 = value; }
		}

		protected string m_choices;
		[Category("FilterViewSpec")]
		[Description("")]
		[StateProperty(FieldTypes.Text)]
		public string Choices
		{
		 	get { return m_choices; }
		 	set { m_choices = value; }
		}

		[Category("FilterViewSpec")]
		[Description("")]
		public string ChoiceLabels
		{
		 	// The getter joins the three labels with commas. The setter applies only a list of
		 	// exactly three items, e.g. "A,B,C" sets all three while "A,B" changes nothing.
		 	get { return StringUtilities.JoinByComma(new List<string>{ComboLabel1, ComboLabel2, ComboLabel3}); }
		 	set
		 	{
				var labels = StringUtilities.SplitByComma(value);
				if (labels.Count == 3)
				{
					ComboLabel1 = labels[0];
					ComboLabel2 = labels[1];
					ComboLabel3 = labels[2];
				}
		 	}
		}

	    protected string m_availableChoices = "";
	    [StateProperty(FieldTypes.Text)]
	    [Category("ChoiceViewSpec")]
		[Description("A comma delimeted list of available choices.")]
	    public virtual string AvailableChoices
	    {
	        get { return m_availableChoices; }
	        set { m_availableChoices = value; }
	    }

		public FilterViewSpec()
		{
			m_type = ControlTypes.Filter;

			Height = 50;
			Dock = AlignmentTypes.DockTop;
		}

	    public override void FireValueChanged(bool fireEvent)
		{
			// Choices is taken from the control before the base method runs, so it already holds
			// the new value at that point.
			Choices = ((IValue<string>)m_control).Value;

			base.FireValueChanged(fireEvent);
		}

		public override void RefreshValues(ICommContext context, bool recurse)
		{
			// The base refresh always runs with recursion on, whatever recurse the caller passed.
			base.RefreshValues(context, true);

			// Only control values if this spec has a control proxy.
		    if (!(m_control is IFilterView))
		       return;

			// build out label/option tree
			var root = new List<CBPair<string, List<CBPair<string, List<string>>>>>();

			// first: this spec's treenode children
			var treeChildren = GetCommChildren<ITreeNodeViewSpec>();
			// Each top-level child becomes a label with a list of pairs. For example, child A with
			// child B that has children C and D yields [(A, [(B, [C, D])])]. Nodes below the third
			// level are not included.
			foreach (var child in treeChildren)
			{
				// prepare new tree child with this as the label
				var pair1 = new CBPair<string, List<CBPair<string, List<string>>>>();
				pair1.First = child.Label;

				// second: set of children of above treeChild
				var treeChildrenLvl2 = child.GetCommChildren<ITreeNodeViewSpec>();
				pair1.Second = new List<CBPair<string, List<string>>>();
				foreach (var child2 in treeChildrenLvl2)
				{
					var pair2 = new CBPair<string, List<string>>();
					pair2.First = child2.Label;

					// third: set of children of above treeChildLvl2
					var treeChildrenLvl3 = child2.GetCommChildren<ITreeNodeViewSpec>();
					pair2.Second = new List<string>();
					foreach (var child3 in treeChildrenLvl3)
					{
						pair2.Second.Add(child3.Label);
					}
					pair1.Second.Add(pair2);
				}

				// The whole tree is rebuilt on every refresh and replaces the control's Options.
				root.Add(pair1);
			}
			((IFilterView)m_control).Options = root;
		}

		protected override void applyValues(ICommContext context)
		{
		    base.applyValues(context);
		}
	}
}
