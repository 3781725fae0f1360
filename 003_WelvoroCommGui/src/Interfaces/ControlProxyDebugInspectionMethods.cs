/*
 * Defines two enumerations for control proxies. The first names what a debug inspection can show,
 * such as age, errors, refresh, reset and layout counts, and suppression states. The second names
 * proxy and view operations, from initialization, layout and value updates through update
 * suppression and block operations.
 */
using System;

namespace Welvoro.Comm.Gui.Interfaces {
	public enum ControlProxyDebugInspectionMethods {
		Random,
		AutoSize,
		Age,
		Errors,
		RefreshCount,
		ResetCount,
		DoLayoutCount,
		GuiEnabledDepth,
		ExpressionEvaluation,
		LayoutSuppressed,
		GuiSuppressed,
		LayoutSuppressedRandomOther,
		DoNothing,
	}
	public enum ControlProxyMethods {
		InitializeProxy,
		InitializeControls,
		ConstructElement,
		Reset,
		Refresh,
		Reparent,
		UpdateValues,
		PullDownValues,
		ActivateElement,
		DestroyElement,
		PrepareToBeDestroyed,
		AddedToParent,
		Add,
		ApplyProperties,
		InitializeEngine,
		DoLayout,
		PreLayout,
		PostLayout,
		PerformLayout,
		InnerDoLayout,
		Xtra1,
		Xtra2,
		Xtra3,
		Xtra4,
		ViewInitializeControl,
		ViewBuildSpec,
		ViewInitializeSpec,
		ViewRebuild,
		ViewApplyValues,
		ViewRefreshValues,
		ViewValidateValues,
		ViewActivate,
		ViewPlay,
		ViewReset,
		ViewCloseout,
		ViewRaiseEvent,
		ViewDoLayout,
		ViewDetachEvents,
		ViewAttachEvents,
		ViewUpdateSpec,
		MinimalReset,
		ResumeGuiUpdates,
		SuppressUpdates,
		AllowUpdates,
		StartBlockOperation,
		EndBlockOperation,
		DoIntermediateUpdates,
	}
}
