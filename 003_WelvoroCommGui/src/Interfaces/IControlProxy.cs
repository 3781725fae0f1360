using System.Collections.Generic;
using System.Drawing;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Gui.Utils;
using Welvoro.Comm.Specs;
using Welvoro.Comm.Utils;

namespace Welvoro.Comm.Gui.Interfaces
{
	/// <summary>
	/// Wrapper around a native control that holds layout, styling and lifecycle state; every Has*
	/// capability flag says whether the matching setter has any effect.
	/// </summary>
	public interface IControlProxy
	{
		/// <summary>
		/// Raw objects are typed as object so the contract stays independent of the widget toolkit.
		/// </summary>
		IObjectItemInfo DataInfo { get; set; }

		object RawGroupingControl { get; set; }// a generic group container which wraps the specific RawContainerControl. Used to make alignment more efficient.

		object RawContainerControl { get; set; }// a generic container which wraps the specific RawControl

		/// <summary>
		/// This is the raw (and very specific) control that is running everything (IE: MyMethods.CreateXXX(). By specific, that means it could be a specific form, button, checkbox, radio, etc...
		/// </summary>
		object RawControl { get; set; }

		object RawLabel { get; set; }

		string Name { get; }

		string Label { get; set; }// this is the tooltip that goes on the RAW_LABEL

		IViewSpec ViewSpec { get; set; }

		bool IsActive { get; }

		bool GuiUpdatesEnabled { get; }// Added this to handle the potential for suppressing Control Updates if the control has suppressed itself.

		int GuiUpdatesDepth { get; }// This allows us to do things like queue updates in a proxy locally without globally suppressing child underlying updates. Ex: if in the middle of a method, we suppress updates, call a nested method that would normally do updates, then resume and call more methods which shouldn't update, with only this method they will... unless this has been implemented.

		int DevelopmentAge { get; }// This allows us to verify that everything is up to date prior to show to allow an invalidate/validate process (so we can't actually validate prior to show if we AREN't shown, but that's ok.)

		ControlProxyDebugInspectionMethods DebugInspectionType { get; set; }// This gives us flexibility in debugging, allowing us to inspect a particular control with whatever method that control offers to inspect itself at that time.

		/// <summary>
		/// Largest size among the children, used when sizing this container.
		/// </summary>
		Size ChildrenMaxSize { get; }

		IControlProxy Parent { get; }
		List<IControlProxy> Children { get; }

		/// <summary>
		/// Each layout suspension is recorded here, so suspend and resume calls can be matched up.
		/// </summary>
		List<ControlUtilities.LayoutMonitorData> SuspensionInfo { get; }//for DEBUG purposes

		bool Visible { get; set; }
		bool Enabled { get; set; }

		bool Expanded { get; set; }// this will only apply to a select few controls by default, but could potentially be integrated into a more generic grouping concept
		bool Checked { get; set; }// this will apply to non-mutually exclusive checkable groups and controls only by default, but could potentially be integrated into other controls for inheriting values
		bool Selected { get; set; }// this will apply to mutually exclusive checkable groups by default, but would effect mutually exclusive checkable controls if that where derived

		int SelectedIndex { get; set; }
		string SelectedId { get; set; }

		string TextFont { get; set; }
		Color TextColor { get; set; }
		Color BackColor { get; set; }

		int Height { get; set; }
		int Width { get; set; }

		int MinimumHeight { get; set; }
		int MinimumWidth { get; set; }

		int MaximumHeight { get; set; }
		int MaximumWidth { get; set; }

		int LeftPosition { get; set; }
		int TopPosition { get; set; }

		// these aren't currently supported, but would be done on children which are in a Height or Width aligned parent and the size of the parent is set
		int TopPadding { get; set; }
		int BottomPadding { get; set; }
		int RightPadding { get; set; }
		int LeftPadding { get; set; }

		// these aren't currently supported, but would be done on any container (groups should be considered containers
		int TopMargin { get; set; }
		int BottomMargin { get; set; }
		int RightMargin { get; set; }
		int LeftMargin { get; set; }

		AlignmentTypes Alignment { get; set; }//not all controls can participate in this (mainly containers)
		AlignmentTypes Dock { get; set; }//not all controls can participate in this.

		ScrollTypes ScrollType { get; set; }//not all support this either

		/// <summary>
		/// Set when any HasSet flag is raised, so an apply pass can skip proxies with nothing
		/// pending.
		/// </summary>
		bool HasAnyChanges { get; set; }

		// these will be generic, but a given field might not be applicable for a given control type... For example, a header row only has an "Expanded" attribute where a TextBoxControl only has a "Text" property.
		bool HasSetVisible { get; set; }
		bool HasSetExpanded { get; set; }
		bool HasSetEnabled { get; set; }
		bool HasSetChecked { get; set; }
		bool HasSetSelected { get; set; }
		bool HasSetTextColor { get; set; }
		bool HasSetBackColor { get; set; }
		bool HasSetTextFont { get; set; }
		bool HasSetSelectedIndex { get; set; }
		bool HasSetSelectedId { get; set; }
		// these aren't currently supported, but would be done on children which are in a Height or Width aligned parent and the size of the parent is set
		bool HasSetMarginLeft { get; set; }
		bool HasSetMarginRight { get; set; }
		bool HasSetMarginTop { get; set; }
		bool HasSetMarginBottom { get; set; }

		// these aren't currently supported, but would be done on any container (groups should be considered containers
		bool HasSetPaddingLeft { get; set; }
		bool HasSetPaddingRight { get; set; }
		bool HasSetPaddingTop { get; set; }
		bool HasSetPaddingBottom { get; set; }

		bool HasSetLeftPosition { get; set; }
		bool HasSetTopPosition { get; set; }

		bool HasSetWidth { get; set; }
		bool HasSetHeight { get; set; }
		bool HasSetAlignment { get; set; }
		bool HasSetDocking { get; set; }
		bool HasSetScrollType { get; set; }

		/// <summary>
		/// The Has and Can flags are read-only capabilities fixed per control type, unlike the
		/// HasSet flags, which are per instance.
		/// </summary>
		bool CanHaveLabel { get; }// if true, the control, if necessary, has built functionality for handling a label for it

		bool HasAlignment { get; }  // if true, the RawControl can participate in the alignment process for aligning relative to other controls within the container
		bool HasDocking { get; }    // if true, the RawControl can dock within a container

		bool HasVisible { get; }

		bool HasEnabled { get; }         // this is Editable for table cells
		bool HasExpanded { get; }

		bool HasChecked { get; }

		bool HasSelected { get; }

		bool HasTextFont { get; }

		bool HasTextColor { get; }

		bool HasBackColor { get; }

		bool HasMargins { get; }
		bool HasPadding { get; }

		bool HasSize { get; }
		bool HasLocation { get; }

		bool HasMouseEvents { get; }
		bool HasMouseMoveEvents { get; }
		bool HasKeyStrokeEvents { get; }

		bool CanInitiateDragAndDrop { get; }
		bool CanHandleDragAndDrop { get; }

		bool CanSuspendLayoutUpdates { get; }

		bool HasScroll { get; }

		bool HasAutoSize { get; }

		/// <summary>
		/// Both checks are expected to fail before construction and while updates are suppressed.
		/// </summary>
		bool IsReadyToUpdate();
		bool IsReadyToLayout();

		/// <summary>
		/// SuppressUpdates and AllowUpdates must be paired; GuiUpdatesDepth counts the nesting, so
		/// updates resume only when it drops back to zero.
		/// </summary>
		void SuppressUpdates();
		void AllowUpdates();

		bool IsGuiUpdatesEnabled();// allows us to check the status of the control, including if it is out of the active portions.

		bool HasNoEventWaits();

		/// <summary>
		/// Check CanAttach or CanDetach before calling AttachEvents or DetachEvents, so handlers
		/// are not wired twice or removed when never added.
		/// </summary>
		bool CanAttach();
		bool CanDetach();
		void AttachEvents( ControlProxyMethods attacher );
		void DetachEvents( ControlProxyMethods detacher );

		// This control proxy's status will tell us what is going on more fully, including if this control is out of date or not, and what all children are.
		void VerifyStatus( int developmentAge, bool shouldBeReady, bool recurse, out IControlProxyStatus status );

		// This allows some level of debugging code to be executed. The objects will update what they want to spit out.
		void UpdateDebug();

		/// <summary>
		/// Lifecycle order: InitializeProxy, ConstructElement, InitializeControls, ActivateElement,
		/// then PrepareToBeDestroyed before DestroyElement.
		/// </summary>
		void InitializeProxy();//allows the proxy to manufacture anything it needs before the element is constructed.

		void ConstructElement();//creates the element and prepares it for having events attached to it, if necessary.

		void InitializeControls();

		bool ActivateElement();

		void PrepareToBeDestroyed();//also remotes it from its parent if...

		void DestroyElement();

		/// <summary>
		/// UpdateValues copies the control into the spec, while Reset and Refresh copy the spec
		/// into the control; calling them in the wrong order overwrites user edits.
		/// </summary>
		void UpdateValues();// updates the spec with values from the GUI object

		void Reset();       // sets the GUI options based on the spec
		void MinimalReset();// enables/disables control only
		void Refresh();     // resets only the values from the spec to the underlying GUI widget.

		void Reparent();

		/// <summary>
		/// PullDownValues is split by property group so size-dependent values can be applied at a
		/// separate point in the layout.
		/// </summary>
		void PullDownValuesOfVisible();
		void PullDownValuesOfSizable();
		void PullDownValuesOfNonSizable();
		void PullDownValues();

		void ApplyProperties();

		/// <summary>
		/// After Add, the parent and child receive AddedToParent, PostAddControlToParent and
		/// PostAddChildControl.
		/// </summary>
		void Add( IControlProxy child );

		void AddedToParent( IControlProxy parent );// called after the parent's internal handling of child addition has be done.

		void PostAddControlToParent( IControlProxy parent );// called after the parent's internal handling of child addition has be done.

		void PostAddChildControl( IControlProxy child );

		List<string> GetAnalysisDetail();

		List<CBPair<string, object>> GetOrderedObjects();

		object GetContainerObject();

		/// <summary>
		/// Each accessor returns the raw object a given operation targets, which may be the
		/// grouping, container or inner control.
		/// </summary>
		object GetStylableObject();
		object GetSizableObject();
		object GetAddableObject();
		object GetObjectToAddTo();
		object GetLabelObject();
		object GetScrollableObject();

		Size GetScrollableSize();

		Size GetPreferredSize();
		Rectangle GetChildrenArea();

		List<object> GetUpdateOrder();

		bool GetCanAddLabelObject();

		bool IsTopLevelObject();// if this is counted as a top level object, return true. Otherwise, return false if this is a standard Control Proxy. This provides a last chance option to skip doing a layout before this particular object is shown/actually laid out. Tree Control Proxy is a top level object, as is the dockable document proxy.

		/// <summary>
		/// PreLayout, DoLayout and PostLayout are the stages of a layout pass.
		/// </summary>
		void Layout();
		void PreLayout();
		void PostLayout();
		void DoLayout();

		void DoIntermediateUpdates();// used for Renderer views because they are buggy. To avoid removing them from the build... needed.
	}
}
