namespace Welvoro.Comm.Develop.Extensions;

using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Windows.Forms;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Gui.Extensions;

/// <summary>
/// Main Debug plugin system.
/// </summary>
public class DebugPluginSystem : GuiSpecSystem
{
    /// <summary>
    /// Constructor.
    /// </summary>
    public DebugPluginSystem()
    {
        // This name is the identifier the host sees for this system, so other code that looks the
        // system up by name must use this exact spelling.
        this.Name = "MainDubugSystem";
        // With ManualSetup false, setup is driven by BringUpToAppState when the Build state
        // arrives rather than by an explicit call.
        this.ManualSetup = false;
    }

    /// <summary>
    /// Gets called when the container moves forward to the given application state.
    /// Applications will typically override this method.
    /// </summary>
    /// <param name="appState">App state to advance to</param>
    /// <param name="context">Context of the calling method</param>
    public override void BringUpToAppState(ApplicationStateType appState, ICommContext context)
    {
        // do base functionality
        base.BringUpToAppState(appState, context);

        // play the spec system
        if (appState == ApplicationStateType.BuildingSystems && !this.m_isPlaying)
        {
            // The four steps run in this order only when the Build state is reached and
            // m_isPlaying is false, so a repeated Build notification does not run them a second
            // time, provided the base class sets m_isPlaying once Play completes.
            this.Setup(context);
            this.Build(context);
            this.FinalInitialize(context);
            // Play runs last, after FinalInitialize, so that playing starts only once setup, build
            // and final initialization have all finished.
            this.Play(context);
            // The plugin's panel: the object item info dialog, added to the common dialogs and
            // shown.
            Startup.MergeViewSpecs dialogs = new Startup.MergeViewSpecs();
            dialogs.AddDialogs(context);
            // The main window is shown after it, and made opaque once the startup is over: then
            // the dialog is brought in front of it.
            System.EventHandler raise = null;
            raise = (sender, e) =>
            {
                Form main = ((Welvoro.Comm.Gui.Interfaces.IViewSpec)context.CurrentMainApplication?.AppSpec)?.ControlProxy?.RawControl as Form;
                if (main == null || !main.Visible || main.Opacity < 1) return;
                Application.Idle -= raise;
                dialogs.BringToFront();
            };
            Application.Idle += raise;
        }
    }

    /// <summary>
    /// Method for initializing this SpecSystem's configuration.
    /// Generally, this method will add and logically group data-related items
    /// that will subsequently be used by/with the system. Dialoges are also often
    /// defined in terms of data tables, which can be setup here as well.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void InitializeSystem(ICommContext context)
    {
        // should we do initialze
        IPreferencesComm prefs = (IPreferencesComm)context.CurrentApplication[@"Preferences"];

        // first do base functionality
        base.InitializeSystem(context);

        // get the data system from the application
        IDataSystem ds = context.CurrentApplication.GetDataSystem(context);

        // configure the local data items for this extension

        // Add ref to model data
        ds.AddDataItem("RequestSelectObject", "Develop", this.GUID, context);
        // Every item registered here goes under the "Develop" category with this system's GUID as
        // owner, so other Develop-package code can find the same shared events by name and
        // category.
        ds.AddDataItem("RequestAddSelectObject", "Develop", this.GUID, context);
        ds.AddDataItem("RequestDeselectObject", "Develop", this.GUID, context);
        ds.AddDataItem("RequestToggleSelectObject", "Develop", this.GUID, context);
        // The item names are plain strings, so any subscriber must use exactly the same spelling;
        // renaming one here quietly separates it from its listeners.
        ds.AddDataItem("NewProject", "Develop", this.GUID, context);
        ds.AddDataItem("ObjectRemoved", "Develop", this.GUID, context);
        ds.AddDataItem("SaveFile", "Develop", this.GUID, context);
        ds.AddDataItem("Open", "Develop", this.GUID, context);
        // Events for Develop package
        ds.AddDataItem("Graphics.ObjectRecentlyAdded", "Develop", this.GUID, context);
        ds.AddDataItem("Editor.SelectDocument", "Develop", this.GUID, context);

        // Application timing notification
        ds.AddDataItem("Application.TimerNotification", "Develop", this.GUID, context);

        // Event for statusstrip
        ds.AddDataItem("StatusStrip.ToggleMessageView", "Develop", this.GUID, context);

        // Event signalling that the application is up
        ds.AddDataItem("AppIsUp", "Develop", this.GUID, context);
    }

    /// <summary>
    /// Gets called when the contained environment is refreshed and should communicate with the persistence.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void Refresh(ICommContext context)
    {
        // first do base functionality
        base.Refresh(context);
    }

    /// <summary>
    /// Method that should setup graphical items that the user interacts with.
    /// This includes GUI-related property setting (naming, sizing, etc)
    /// as well as setting event handlers and tooltip help.
    /// Generally, the Build() method will also do heavy initialization work and
    /// utilize AddDataItem(), AddItem(), AddCommand(), and AddHook() functionality.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void Setup(ICommContext context)
    {
        // first do base functionality
        base.Setup(context);
    }

    /// <summary>
    /// Method for building the logic that this SpecSystem container represents.
    /// This means building up all child items and handling their relationships
    /// as needed. AddDataItem, AddItem, AddCommand, AddHook, AddMask, as well as
    /// item specific initialization will occur in this method.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void Build(ICommContext context)
    {
        // first do base functionality
        base.Build(context);
    }

    /// <summary>
    /// Gets called when the Play() is done to indicate that the method is
    /// taking place after play, and some things should not be set up until
    /// this call.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void FinalInitialize(ICommContext context)
    {
        // first do base functionality
        base.FinalInitialize(context);
    }

    /// <summary>
    /// Gets called when the SpecSystem has completed the BringUpToAppState() and should
    /// begin playing out its logical role. For extensions, this would be adding
    /// toolbars to menus and docking, for example.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void Play(ICommContext context)
    {
        // first do base functionality
        base.Play(context);
    }

    /// <summary>
    /// Gets called to apply initial, factory default values.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void ApplyDefaults(ICommContext context)
    {
        // first do base functionality
        base.ApplyDefaults(context);
    }

    /// <summary>
    /// Gets called when any saved state configuration should be applied.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    [LaunchableMethod("System")]
    public override void ApplyState(ICommContext context)
    {
        // first do base functionality
        base.ApplyState(context);
    }

    /// <summary>
    /// Gets called before the context is closing to allow for any persistence and shutdown logic to occur.
    /// </summary>
    /// <param name="context">Context of the calling method</param>
    public override void CloseSystem(ICommContext context)
    {
        // first do base functionality
        base.CloseSystem(context);
    }

    /// <summary>
    /// Gets the CommBase object to use in traversing the heirarchy in search of
    /// CommEvents. Defaults to this, but could be an ancestor Comm object.
    /// </summary>
    /// <returns>Comm object to use as search start</returns>
    protected override ICommBase getSearchStart()
    {
        // The search for CommEvents starts wherever the base class decides; this override changes
        // nothing about it.
        return base.getSearchStart();
    }

    /// <summary>
    /// Entry point for broker-item supported commands.
    /// The sender and args parameters are passed on to the base behavior.
    /// </summary>
    /// <param name="sender">Comm object that sent event</param>
    /// <param name="args">Comm object-specific args that describe arg</param>
    public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
    {
        // pass to base behavior
        base.HandleCommandEvent(sender, args);
    }
}
