/*
 * Keeps the layout and appearance state of one GUI element in protected fields behind virtual
 * properties, each tagged with a StateProperty field type and the "GuiSpec" category so the
 * settings can be stored and edited as data. Play here only records that it ran and leaves the
 * real playing to derived specs. Side hierarchies link specs by GUID strings held in properties
 * found by reflection: getSideProperties fetches a group's parent and children properties from
 * SearchManager, SetSideParent writes the parent's GUID and then calls AddSideChild on the parent,
 * and GetSideParent turns the stored GUID back into an object through SearchManager.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.ComponentModel;
using System.Drawing;
using System.Reflection;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Specs
{
	/// <summary>
	/// Layout and appearance settings of one GUI element, kept as state properties, with the side
	/// hierarchies its SideParent and SideChildren properties describe. Play runs the spec and then
	/// its child GUI specs.
	/// </summary>
	public abstract class GuiSpec : SpecBase, IGuiSpec
	{
		#region Fields

		protected string m_selectedId;
		protected bool m_sizeToContainer;
		protected bool m_forceAutoSizeOff;
		protected bool m_autoScroll;
		protected bool m_isIsolated;
		/// <summary>
		/// Visible and Enabled are the only flags that start true; every other flag starts false.
		/// </summary>
		protected bool m_visible = true;
		protected bool m_enabled = true;
		protected bool m_expanded;
		protected bool m_checked;
		protected bool m_selected;
		/// <summary>
		/// Starts at -1, a value no zero-based index takes, so a new spec does not point at the
		/// first item.
		/// </summary>
		protected int m_selectedIndex = -1;
		protected string m_textFont;
		/// <summary>
		/// Color.Empty compares unequal to every real color, black included, so an unset color can
		/// be told apart from one set to black.
		/// </summary>
		protected Color m_backColor = Color.Empty;
		protected Color m_textColor = Color.Empty;
		protected string m_tooltip;
		protected string m_resourceId;
		protected string m_guiLayoutParent;
		protected string m_guiChildLayouts;
		/// <summary>
		/// Margins, paddings and positions start at 0.
		/// </summary>
		protected int m_leftMargin, m_rightMargin, m_topMargin, m_bottomMargin;
		protected int m_leftPadding, m_rightPadding, m_topPadding, m_bottomPadding;
		protected int m_leftPosition, m_topPosition;
		/// <summary>
		/// Sizes and their limits start at -1 rather than 0, a value no real size takes, so an
		/// unset size can be told apart from one set to 0.
		/// </summary>
		protected int m_width = -1, m_height = -1;
		protected int m_minimumWidth = -1, m_minimumHeight = -1, m_maximumWidth = -1, m_maximumHeight = -1;
		protected bool m_dragEnabled, m_dropEnabled;
		protected AlignmentTypes m_alignment;
		protected AlignmentTypes m_dock;
		protected ScrollTypes m_scrollType;

		#endregion

		#region Properties

		/// <summary>
		/// Declared as a String50 field, which FirebirdDatabaseHandler.GetFieldType creates as
		/// VARCHAR(50).
		/// </summary>
		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual string SelectedId { get { return m_selectedId; } set { m_selectedId = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool SizeToContainer { get { return m_sizeToContainer; } set { m_sizeToContainer = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool ForceAutoSizeOff { get { return m_forceAutoSizeOff; } set { m_forceAutoSizeOff = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool AutoScroll { get { return m_autoScroll; } set { m_autoScroll = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool IsIsolated { get { return m_isIsolated; } set { m_isIsolated = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool Visible { get { return m_visible; } set { m_visible = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool Enabled { get { return m_enabled; } set { m_enabled = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool Expanded { get { return m_expanded; } set { m_expanded = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool Checked { get { return m_checked; } set { m_checked = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool Selected { get { return m_selected; } set { m_selected = value; } }

		/// <summary>
		/// An Integer field, which the Firebird handler creates as BIGINT and writes through
		/// Convert.ToInt64, so the starting -1 is stored as -1.
		/// </summary>
		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int SelectedIndex { get { return m_selectedIndex; } set { m_selectedIndex = value; } }

		[StateProperty(FieldTypes.String255)]
		[Category("GuiSpec")]
		public virtual string TextFont { get { return m_textFont; } set { m_textFont = value; } }

		/// <summary>
		/// The Color is declared as a String50 field, so it is kept under a text field type rather
		/// than a numeric one.
		/// </summary>
		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual Color BackColor { get { return m_backColor; } set { m_backColor = value; } }

		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual Color TextColor { get { return m_textColor; } set { m_textColor = value; } }

		/// <summary>
		/// Text fields carry no length; the Firebird handler creates them as BLOB SUB_TYPE TEXT, so
		/// a long tooltip is not cut to 255 characters.
		/// </summary>
		[StateProperty(FieldTypes.Text)]
		[Category("GuiSpec")]
		public virtual string Tooltip { get { return m_tooltip; } set { m_tooltip = value; } }

		[StateProperty(FieldTypes.String255)]
		[Category("GuiSpec")]
		public virtual string ResourceId { get { return m_resourceId; } set { m_resourceId = value; } }

		[StateProperty(FieldTypes.String255)]
		[Category("GuiSpec")]
		public virtual string GuiLayoutParent { get { return m_guiLayoutParent; } set { m_guiLayoutParent = value; } }

		[StateProperty(FieldTypes.Text)]
		[Category("GuiSpec")]
		public virtual string GuiChildLayouts { get { return m_guiChildLayouts; } set { m_guiChildLayouts = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int LeftMargin { get { return m_leftMargin; } set { m_leftMargin = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int RightMargin { get { return m_rightMargin; } set { m_rightMargin = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int TopMargin { get { return m_topMargin; } set { m_topMargin = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int BottomMargin { get { return m_bottomMargin; } set { m_bottomMargin = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int LeftPadding { get { return m_leftPadding; } set { m_leftPadding = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int RightPadding { get { return m_rightPadding; } set { m_rightPadding = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int TopPadding { get { return m_topPadding; } set { m_topPadding = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int BottomPadding { get { return m_bottomPadding; } set { m_bottomPadding = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int LeftPosition { get { return m_leftPosition; } set { m_leftPosition = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int TopPosition { get { return m_topPosition; } set { m_topPosition = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int Width { get { return m_width; } set { m_width = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int Height { get { return m_height; } set { m_height = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int MinimumWidth { get { return m_minimumWidth; } set { m_minimumWidth = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int MinimumHeight { get { return m_minimumHeight; } set { m_minimumHeight = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int MaximumWidth { get { return m_maximumWidth; } set { m_maximumWidth = value; } }

		[StateProperty(FieldTypes.Integer)]
		[Category("GuiSpec")]
		public virtual int MaximumHeight { get { return m_maximumHeight; } set { m_maximumHeight = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool DragEnabled { get { return m_dragEnabled; } set { m_dragEnabled = value; } }

		[StateProperty(FieldTypes.Boolean)]
		[Category("GuiSpec")]
		public virtual bool DropEnabled { get { return m_dropEnabled; } set { m_dropEnabled = value; } }

		/// <summary>
		/// Enum values, like the colors, are declared as String50 fields; Alignment and Dock share
		/// the AlignmentTypes enum.
		/// </summary>
		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual AlignmentTypes Alignment { get { return m_alignment; } set { m_alignment = value; } }

		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual AlignmentTypes Dock { get { return m_dock; } set { m_dock = value; } }

		[StateProperty(FieldTypes.String50)]
		[Category("GuiSpec")]
		public virtual ScrollTypes ScrollType { get { return m_scrollType; } set { m_scrollType = value; } }

		#endregion

		#region Play and events

		/// <summary>
		/// Records the call; each derived spec plays itself and, when recurse is set, its children
		/// (as NodeViewSpec and SimpleGuiSpec do), so they are played once.
		/// </summary>
		[LaunchableMethod("SystemBase")]
		public virtual void Play(ICommContext context, bool recurse)
		{
			// Adds "Play" to m_methodsRun on each call and does nothing else, so a derived Play
			// that skips the base call leaves no such record.
			m_methodsRun.Add("Play");
		}

		/// <summary>
		/// A GUI spec passes no event up by itself: the derived spec (NodeViewSpec) sends it to its
		/// parent or its spec system, so an event climbs each level of the view tree once.
		/// </summary>
		public override void RaiseEvent(ICommBase sender, CommandEventArgs args)
		{
		}

		/// <summary>
		/// Hook for a spec that fires events from its control; a derived spec raises the event
		/// (fireEvent) or handles it itself. A plain GUI spec has no control, so nothing is fired.
		/// </summary>
		public virtual void FireEvent(CommandEventArgs args, bool fireEvent)
		{
		}

		#endregion

		#region ISideHierarchy

		/// <summary>
		/// Returns the (parent, children) property pair SearchManager found for this spec's runtime
		/// type and the group; an unknown group gives a pair of nulls, so callers test First and
		/// Second instead of handling a missing key.
		/// </summary>
		private CBPair<PropertyInfo, PropertyInfo> getSideProperties(string group)
		{
			Dictionary<string, CBPair<PropertyInfo, PropertyInfo>> props = SearchManager.Instance.GetSideProperties(GetType());
			CBPair<PropertyInfo, PropertyInfo> pair;
			if (!props.TryGetValue(group, out pair))
				pair = new CBPair<PropertyInfo, PropertyInfo>(null, null);
			return pair;
		}

		/// <summary>
		/// Stores the parent's GUID in the property marked SideParent for the group and registers
		/// this spec with the parent.
		/// </summary>
		public virtual void SetSideParent(string group, ISideHierarchy parent)
		{
			CBPair<PropertyInfo, PropertyInfo> pair = getSideProperties(group);
			// Without a writable parent property the call does nothing: no GUID is stored and the
			// parent is not told about this child.
			if (pair.First == null || !pair.First.CanWrite)
				return;
			// A null parent writes null, clearing the link, and registers nothing.
			pair.First.SetValue(this, parent != null ? parent.GUID : null, null);
			// The parent then adds this spec's GUID to its own children property, so one call
			// links both sides; a GuiSpec parent without a writable children property ignores it.
			if (parent != null)
				parent.AddSideChild(group, this);
		}

		/// <summary>
		/// Appends the child's GUID to the comma-joined property marked SideChildren for the group,
		/// once.
		/// </summary>
		public virtual void AddSideChild(string group, ISideHierarchy child)
		{
			CBPair<PropertyInfo, PropertyInfo> pair = getSideProperties(group);
			// A null child, or a group without a writable children property, leaves the list
			// untouched.
			if (child == null || pair.Second == null || !pair.Second.CanWrite)
				return;
			// The children property holds the GUIDs as one comma-joined string; it is split,
			// extended and joined back as a whole.
			List<string> guids = StringUtilities.SplitByComma((string)pair.Second.GetValue(this, null));
			// The property is written only when the GUID is new, so adding the same child twice,
			// e.g. from two SetSideParent calls, leaves one entry.
			if (!guids.Contains(child.GUID))
			{
				guids.Add(child.GUID);
				pair.Second.SetValue(this, StringUtilities.JoinByComma(guids), null);
			}
		}

		public virtual ISideHierarchy GetSideParent(string group, ICommContext context)
		{
			CBPair<PropertyInfo, PropertyInfo> pair = getSideProperties(group);
			// Only a parent property is needed here, not a writable one.
			if (pair.First == null)
				return null;
			// A value that is not a string reads as null and, like an empty GUID, gives no parent.
			string guid = pair.First.GetValue(this, null) as string;
			if (string.IsNullOrEmpty(guid))
				return null;
			// Only the GUID is stored, so the parent object is looked up through SearchManager in
			// the given context on each call.
			return SearchManager.Instance.GetGuidById<ISideHierarchy>(guid, context);
		}

		#endregion
	}
}
