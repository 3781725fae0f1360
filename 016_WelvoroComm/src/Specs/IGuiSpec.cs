/*
 * Describes a GUI element spec: selection state, visibility and enablement flags, font, colors and
 * tooltip, and layout parent and child strings. It also carries margins, padding, position, size
 * limits, drag and drop flags, alignment, docking and scrolling, plus a Play step that takes a
 * context and a recurse flag. Through ISpecBase it also has the initialize, build and update
 * steps.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Context;
using System.Drawing;

#pragma warning disable 1591

namespace Welvoro.Comm.Specs
{
	public interface IGuiSpec : ISpecBase, ISideHierarchy
	{
		string SelectedId { get; set; }
		bool SizeToContainer { get; set; }
		bool ForceAutoSizeOff { get; set; }
		bool AutoScroll { get; set; }
		bool IsIsolated { get; set; }
		bool Visible { get; set; }
		bool Enabled { get; set; }
		bool Expanded { get; set; }
		bool Checked { get; set; }
		bool Selected { get; set; }
		int SelectedIndex { get; set; }
		string TextFont { get; set; }
		Color BackColor { get; set; }
		Color TextColor { get; set; }
		string Tooltip { get; set; }
		string ResourceId { get; set; }
		string GuiLayoutParent { get; set; }
		string GuiChildLayouts { get; set; }
		int LeftMargin { get; set; }
		int RightMargin { get; set; }
		int TopMargin { get; set; }
		int BottomMargin { get; set; }
		int LeftPadding { get; set; }
		int RightPadding { get; set; }
		int TopPadding { get; set; }
		int BottomPadding { get; set; }
		int LeftPosition { get; set; }
		int TopPosition { get; set; }
		int Width { get; set; }
		int Height { get; set; }
		/// <summary>
		/// Nothing here ties Width or Height to the minimum and maximum values, so any clamping is
		/// left to implementers.
		/// </summary>
		int MinimumWidth { get; set; }
		int MinimumHeight { get; set; }
		int MaximumWidth { get; set; }
		int MaximumHeight { get; set; }
		bool DragEnabled { get; set; }
		bool DropEnabled { get; set; }
		AlignmentTypes Alignment { get; set; }
		AlignmentTypes Dock { get; set; }
		ScrollTypes ScrollType { get; set; }

		void Play(ICommContext context, bool recurse);
	}
}
