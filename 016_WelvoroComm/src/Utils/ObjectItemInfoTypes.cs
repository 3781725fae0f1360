using System.Runtime.Serialization.Formatters.Binary;


using Welvoro.Comm.Extensions;					// for logger
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	/// <summary>
	/// Implemented by anything that exposes hierarchy info; the setter lets the item be replaced.
	/// </summary>
	public interface IObjectItemInfoHandler
	{
		IObjectItemInfo InfoItem { get; set; }
	}

	/// <summary>
	/// Unknown is the default value; Locked and Archived items are not meant to change.
	/// </summary>
	public enum ObjectItemStatusType
	{
		Unknown,									// Unknown
		Uninitialized,								// Uninitialized
		Active,										// Actively being used
		Invalidated,								// Invalidated, but not yet updated
		Locked,										// No changes can be made
		ScheduledForDeletion,						// Scheduled for deletion
		Archived,									// Archived
	};

	#region ObjectPropertyType
	/// <summary>	
	/// The ObjectProperty enum is just a convience enum used to
	/// easilly organize and referece to the properties of many different interface members.
	/// 
	/// The enum is just a list of all the possible properties that any interface type may use, 
	/// thus it may not include ALL the properties for any particular interface, but do include
	/// any commonly used ones.
	/// 
	/// Custom should be used when the interface cannot be described by any of the other properties in the enum.
	/// </summary>
	public enum ObjectProperty
	{
		SelectedId = 0,										// .SelectedId
		SizeToContainer = 1,								// .SizeToContainer
		ForceAutoSizeOff = 2,								// .ForceAutoSizeOff
		AutoScroll = 3,										// .AutoScroll
		IsIsolated = 4,										// .IsIsolated

		Visible = 5,										// .Visible
		Enabled = 6,										// .Enabled
		Expanded = 7,										// .Expanded
		Checked = 8,										// .Checked
		Selected = 9,										// .Selected
		SelectedIndex = 10,									// .SelectedIndex

		TextFont = 11,										// .TextFont
		BackColor = 12,										// .BackColor
		TextColor = 13,										// .TextColor
		Tooltip = 14,										// .Tooltip
		ResourceId = 15,									// .ResourceId
		Image = 16,											// .Image

		LeftMargin = 17,									// .LeftMargin
		RightMargin = 18,									// .RightMargin
		TopMargin = 19,										// .TopMargin
		BottomMargin = 20,									// .BottomMargin

		LeftPadding = 21,									// .LeftPadding
		RightPadding = 22,									// .RightPadding
		TopPadding = 23,									// .TopPadding
		BottomPadding = 24,									// .BottomPadding

		LeftPosition = 25,									// .LeftPosition
		TopPosition = 26,									// .TopPosition
		Width = 27,											// .Width
		Height = 28,										// .Height
		/// <summary>
		/// The size limits have no trailing comments but follow the same one-to-one naming with
		/// IGuiSpec.
		/// </summary>
		MinimumWidth = 29,				
		MinimumHeight = 30,
		MaximumWidth = 31,
		MaximumHeight = 32,

		DragEnabled = 33,									// .DragEnabled
		DropEnabled = 34,									// .DropEnabled

		Alignment = 35,										// .Alignment
		Dock = 36,											// .Dock
		ScrollType = 37,

		Text = 38,											// .Text

		/// <summary>
		/// Custom sits at 1000, well clear of the built-in values, so new built-ins can be added
		/// below it without a clash.
		/// </summary>
		Custom = 1000,
	}
	#endregion
}
