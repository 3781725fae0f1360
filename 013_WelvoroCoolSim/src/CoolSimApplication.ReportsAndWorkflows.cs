/*
 * Builds the application's message, report, resource and workflow systems, plus
 * execution-container systems that react to view specs. Each Create method makes a named system,
 * fills it and attaches it to the current application taken from the context. The Import and Open
 * workflows chain nodes. Each node's entering actions run one command, and its condition, set by
 * addStandardAndExpression, waits for that command's EndLongOperation before advancing. Data moves
 * between the chained commands only through property copies addressed by command GUID, so each
 * node builder hands its command back through a ref parameter.
 */
namespace Welvoro.CoolSim;

using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Expressions;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Graphics;
using Welvoro.Comm.Graphics.Commands;
using Welvoro.Comm.Gui.Extensions;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Singletons;
using Welvoro.CoolSim.Commands;
using Welvoro.CoolSim.Extensions;
using System;
using System.Collections.Generic;
using System.ComponentModel;

public partial class CoolSimApplication
{
    #region Application Structure Splits: Gui, Resources, File etc.
    /// <summary>
    /// Builds the MessageView GUI system and attaches it to the current application. Its link root,
    /// MessagesLink, holds one message table sorted by EventDate, newest first.
    /// </summary>
    public virtual IGuiSpecSystem CreateMessageSystem(ICommContext context)
    {
        IApplicationComm app = context.CurrentApplication;

        IGuiSpecSystem messageSystem = new GuiSpecSystem()
        {
            ManualSetup = true,
            Name = "MessageView"
        };

        LinkRootViewSpec linkRoot = new LinkRootViewSpec();
        messageSystem.Root.Add("MessagesLink", linkRoot);

        MessageTableViewSpec messageTableView = new MessageTableViewSpec()
        {
            Name = "MessageTable",
            SortBy = "EventDate",
            SortAsc = false,
            Dock = Welvoro.Comm.Specs.AlignmentTypes.AnchorFill,
        };

        // The table is paired with the common MessageView dialog only when the path search returns
        // exactly one match and that match is a view spec. Zero or several matches leave BuddyId
        // unset.
        string messageViewPath = @"$(CurrentApplication)/Dialogs/[0]/CommonDialogs/MessageView";

        List<ICommBase> messageViews = SearchManager.Instance.PathSearch(messageViewPath, context);
        if (messageViews.Count == 1 && messageViews[0] is IViewSpec viewSpec)
        {
            messageTableView.BuddyId = viewSpec.GUID;
        }
        linkRoot.Add(messageTableView);


        app.Add(messageSystem);


        return messageSystem;
    }

    /// <summary>
    /// Builds the Reports GUI system, whose link root holds a tab panel containing the reports
    /// browser. Unlike the message system, it is attached to the application before its tree is
    /// filled.
    /// </summary>
    public virtual IGuiSpecSystem CreateReportSystem(ICommContext context)
    {
        IApplicationComm app = context.CurrentApplication;

        IGuiSpecSystem guiSpecSystem = new GuiSpecSystem()
        {
            ManualSetup = true,
            Name = "Reports"
        };

        app.Add(guiSpecSystem);

        LinkRootViewSpec linkRoot = new LinkRootViewSpec();
        guiSpecSystem.Root.Add("ReportsLink", linkRoot);

        TabViewSpec reportsTabs = new TabViewSpec()
        {
            Name = "Reports Panel",
            Label = "Reports",
            Dock = Welvoro.Comm.Specs.AlignmentTypes.AnchorFill,
        };
        reportsTabs.Add(NewReportsBrowser());
        linkRoot.Add(reportsTabs);

        return guiSpecSystem;
    }

    /// <summary>
    /// Creates the browser view that shows reports. It starts at about:blank, and BlankHtml
    /// supplies a placeholder page telling the user to click Run on the Design tab and then Status
    /// Report. Being static, it needs no application instance.
    /// </summary>
    internal static WebBrowserViewSpec NewReportsBrowser()
    {
        WebBrowserViewSpec reportsBrowser = new()
        {
            Name = "Reports Browser",
            Dock = Welvoro.Comm.Specs.AlignmentTypes.AnchorFill,
        };

        reportsBrowser.Address = "about:blank";
        reportsBrowser.BlankHtml =
            "<!doctype html><html><head><meta charset=\"utf-8\"><style>html,body{height:100%;margin:0}body{display:flex;align-items:center;justify-content:center;background:#f5f5f5;color:#666;font:14px/1.5 Inter,\"Segoe UI\",system-ui,sans-serif}"
            + "main{max-width:26rem;padding:24px;text-align:center;text-wrap:balance}h1{margin:0 0 8px;color:#1a1a1a;font-size:18px;font-weight:600}b{color:#1a1a1a;font-weight:600}</style></head>"
            + "<body><main><h1>No report yet</h1>On the <b>Design</b> tab, click <b>Run</b> to send this "
            + "model for simulation. When the job finishes, click <b>Status Report</b> and its report opens here.</main></body></html>";

        return reportsBrowser;
    }

    /// <summary>
    /// Creates an empty resource system named Resources and attaches it to the current application.
    /// </summary>
    public IResourceSystem CreateResourceSystem(ICommContext context)
    {
        IApplicationComm app = context.CurrentApplication;

        IResourceSystem resourceSystem = new ResourceSystem()
        {
            Name = "Resources"
        };

        app.Add(resourceSystem);
        return resourceSystem;
    }
    #endregion

    #region Application Workflows
    /// <summary>
    /// The default workflows are added before the system is attached, so the application receives
    /// it already populated.
    /// </summary>
    public virtual IWorkflowSystem CreateWorkflowSystem(ICommContext context)
    {
        IApplicationComm app = context.CurrentApplication;

        IWorkflowSystem workflowSystem = new WorkflowSystem()
        {
            Name = "WorkflowSystem"
        };

        createDefaultWorkflows(workflowSystem, context);

        app.Add(workflowSystem);
        return workflowSystem;
    }

    /// <summary>
    /// Each workflow gets the Args path of its matching common command, and its property copies
    /// read the file name from that object.
    /// </summary>
    protected virtual void createDefaultWorkflows(IWorkflowSystem system, ICommContext context)
    {
        IWorkflowRootComm importWorkflow = createImportWorkflow("$(CurrentApplication)/Commands/[0]/CommonCommands/ImportWorkflow/Args", context);
        system.Add(importWorkflow);

        IWorkflowRootComm openWorkflow = createOpenWorkflow("$(CurrentApplication)/Commands/[0]/CommonCommands/OpenWorkflow/Args", context);
        system.Add(openWorkflow);
    }

    /// <summary>
    /// Gives a node its advance rule. Its passed actions hold an advance action for the node's own
    /// GUID. Its expression is true only when CommandName is EndLongOperation and Caller equals id.
    /// Callers pass the GUID of the command the node runs, so a node advances when its own long
    /// operation ends, not when another command's does. The VariableReplacementOnly values carry
    /// the $(…) variables, while the literal values are compared as written.
    /// </summary>
    protected virtual void addStandardAndExpression(IWorkflowNodeComm node, string id)
    {
        IContainerComm nodeActionsEntering = node.PassedActions;
        WorkflowAdvanceAction advanceAction = new WorkflowAdvanceAction() { WorkflowId = node.GUID };
        nodeActionsEntering.Add(advanceAction);

        IWorkflowNodeComm target = node;
        target.Expression = new ExpressionAnd()
        {
            Left = new ExpressionEqual()
            {
                Left = new ExpressionValue()
                {
                    ValueType = ValueRenderType.VariableReplacementOnly,
                    Value = "$(CommandName)"
                },
                Right = new ExpressionValue()
                {
                    Value = "EndLongOperation"
                }
            },
            Right = new ExpressionEqual()
            {
                Left = new ExpressionValue()
                {
                    ValueType = ValueRenderType.VariableReplacementOnly,
                    Value = "$(Caller)"
                },
                Right = new ExpressionValue()
                {
                    Value = id
                }
            }
        };
    }

    /// <summary>
    /// Appends input commands to the entering actions and output commands to the exiting actions,
    /// keeping list order.
    /// </summary>
    protected virtual void addWorkflowCommands(IWorkflowNodeComm node, List<ICommandBase> input, List<ICommandBase> output)
    {
        foreach (ICommandBase command in input)
        {
            node.EnteringActions.Add(command);
        }

        foreach (ICommandBase command in output)
        {
            node.ExitingActions.Add(command);
        }
    }

    /// <summary>
    /// Builds the ImportLegacyAction node around a new import command carrying the given progress
    /// share. The command is also returned through the ref parameter so the caller can route file
    /// names to and from it by GUID.
    /// </summary>
    protected virtual IWorkflowNodeComm getImportWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
    {
        WorkflowNodeComm node = new WorkflowNodeComm()
        {
            Name = "ImportLegacyAction"
        };

        ImportLegacyCommand importCommand = new ImportLegacyCommand()
        {
            ProgressPercent = percent
        };
        // The node waits on this import command's GUID, so the command must exist before the
        // expression is built.
        addStandardAndExpression(node, importCommand.GUID);

        IContainerComm nodeActionsEntering = node.EnteringActions;
        nodeActionsEntering.Add(importCommand);
        command = importCommand;

        return node;
    }

    /// <summary>
    /// Same pattern as the import node, using a SaveCommand named SaveCommand.
    /// </summary>
    protected virtual IWorkflowNodeComm getSaveWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
    {
        WorkflowNodeComm node = new WorkflowNodeComm()
        {
            Name = "Save"
        };

        SaveCommand serializationCommand = new SaveCommand()
        {
            Name = "SaveCommand",
            ProgressPercent = percent
        };
        addStandardAndExpression(node, serializationCommand.GUID);

        IContainerComm nodeActionsEntering = node.EnteringActions;
        nodeActionsEntering.Add(serializationCommand);
        command = serializationCommand;

        return node;
    }

    /// <summary>
    /// Same pattern with an OpenFileCommand. Here the ref parameter is set before the expression is
    /// built, which changes nothing, since both steps only read the new command.
    /// </summary>
    protected virtual IWorkflowNodeComm getOpenWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
    {
        WorkflowNodeComm node = new WorkflowNodeComm()
        {
            Name = "Open"
        };

        OpenFileCommand serializationCommand = new OpenFileCommand()
        {
            ProgressPercent = percent
        };
        command = serializationCommand;
        addStandardAndExpression(node, serializationCommand.GUID);
        IContainerComm nodeActionsEntering = node.EnteringActions;
        nodeActionsEntering.Add(serializationCommand);

        return node;
    }

    /// <summary>
    /// Same pattern with a RefreshGeometryDocumentAction, whose GraphicsDocument input the
    /// workflows fill from the open command's result.
    /// </summary>
    protected virtual IWorkflowNodeComm getRefreshGraphicsWorkflowNode(double percent, ICommContext context, ref ICommandBase command)
    {
        WorkflowNodeComm node = new WorkflowNodeComm()
        {
            Name = "RefreshGraphics",
        };

        RefreshGeometryDocumentAction refreshDocumentCommand = new RefreshGeometryDocumentAction()
        {
            ProgressPercent = percent,
        };
        command = refreshDocumentCommand;
        addStandardAndExpression(node, refreshDocumentCommand.GUID);

        IContainerComm nodeActionsEntering = node.EnteringActions;
        nodeActionsEntering.Add(refreshDocumentCommand);

        return node;
    }

    /// <summary>
    /// Chains import, open and refresh nodes, each given 33 percent of progress, 99 in all.
    /// dataPath names the ImportWorkflow command's Args object.
    /// </summary>
    protected virtual IWorkflowRootComm createImportWorkflow(string dataPath, ICommContext context)
    {
        WorkflowRootComm importWorkflow = new WorkflowRootComm()
        {
            Name = "Import"
        };

        // Each node builder always assigns its command, so these null starting values are replaced
        // before any GUID below is read.
        ICommandBase importCommand = null;
        IWorkflowNodeComm importNode = getImportWorkflowNode(33, context, ref importCommand);

        ICommandBase openCommand = null;
        IWorkflowNodeComm openNode = getOpenWorkflowNode(33, context, ref openCommand);

        ICommandBase refreshCommand = null;
        IWorkflowNodeComm refreshNode = getRefreshGraphicsWorkflowNode(33, context, ref refreshCommand);

        importWorkflow.Add(importNode);
        importWorkflow.Add(openNode);
        importWorkflow.Add(refreshNode);

        CopyPropertyCommand copyImportFileNameToImportAction = new CopyPropertyCommand()
        {
            SourcePath = dataPath,
            SourceName = "ImportFilename",

            DestinationPath = importCommand.GUID,
            DestinationName = "FileName",
        };
        // Inserted at position 0, ahead of the import command already in the list, so FileName is
        // copied from ImportFilename before the import runs.
        importNode.EnteringActions.Add(copyImportFileNameToImportAction, 0);

        // The import's ResultData becomes the file name the open command reads, which is how the
        // import output reaches the open step.
        CopyPropertyCommand copyResultDataToOpenAction = new CopyPropertyCommand()
        {
            SourcePath = importCommand.GUID,
            SourceName = "ResultData",
            DestinationPath = openCommand.GUID,
            DestinationName = "FileName",
        };
        openNode.EnteringActions.Add(copyResultDataToOpenAction, 0);

        // The string True is set for NeedsRenaming only in this workflow; the Open workflow does
        // not touch it.
        SetPropertyCommand setNeedsRenameToOpenAction = new SetPropertyCommand()
        {
            PropertyPath = openCommand.GUID,
            PropertyName = "NeedsRenaming",
            PropertyValue = "True"
        };
        openNode.EnteringActions.Add(setNeedsRenameToOpenAction, 0);

        // DataPath is this application's GUID, in both this workflow and the Open workflow.
        SetPropertyCommand setDataPathToOpenAction = new SetPropertyCommand()
        {
            PropertyPath = openCommand.GUID,
            PropertyName = "DataPath",
            PropertyValue = this.GUID
        };
        openNode.EnteringActions.Add(setDataPathToOpenAction, 0);


        // The refresh command receives the open command's ResultData as its GraphicsDocument.
        CopyPropertyCommand copyResultDataToRefreshAction = new CopyPropertyCommand()
        {
            SourcePath = openCommand.GUID,
            SourceName = "ResultData",
            DestinationPath = refreshCommand.GUID,
            DestinationName = "GraphicsDocument",
        };
        refreshNode.EnteringActions.Add(copyResultDataToRefreshAction, 0);


        // After refresh, the package's short file name and display name are cleared. Its FileName
        // is then set to the import source name rather than to the file the open step read.
        SetPropertyCommand setCurrentPackageLastKnownShortFilepathToEmpty = new SetPropertyCommand()
        {
            PropertyPath = "$(CurrentPackage)",
            PropertyName = "LastKnownShortFileName",
            PropertyValue = ""
        };
        refreshNode.ExitingActions.Add(setCurrentPackageLastKnownShortFilepathToEmpty, 0);

        SetPropertyCommand setCurrentPackageDisplayNameToEmpty = new SetPropertyCommand()
        {
            PropertyPath = "$(CurrentPackage)",
            PropertyName = "DisplayName",
            PropertyValue = ""
        };
        refreshNode.ExitingActions.Add(setCurrentPackageDisplayNameToEmpty, 0);


        CopyPropertyCommand copyImportFileNameToCurrentPackageFileName = new CopyPropertyCommand()
        {
            SourcePath = dataPath,
            SourceName = "ImportFilename",

            DestinationPath = "$(CurrentPackage)",
            DestinationName = "FileName",
        };
        refreshNode.ExitingActions.Add(copyImportFileNameToCurrentPackageFileName, 0);


        return importWorkflow;
    }

    /// <summary>
    /// Chains open and refresh nodes at 50 percent each, 100 in all. Unlike Import, there is no
    /// rename flag and no package update on exit.
    /// </summary>
    protected virtual IWorkflowRootComm createOpenWorkflow(string dataPath, ICommContext context)
    {
        WorkflowRootComm openWorkflow = new WorkflowRootComm()
        {
            Name = "Open"
        };

        ICommandBase openCommand = null;
        IWorkflowNodeComm openNode = getOpenWorkflowNode(50, context, ref openCommand);

        ICommandBase refreshCommand = null;
        IWorkflowNodeComm refreshNode = getRefreshGraphicsWorkflowNode(50, context, ref refreshCommand);

        openWorkflow.Add(openNode);
        openWorkflow.Add(refreshNode);

        // The file name comes from the FileName property of the OpenWorkflow command's Args.
        CopyPropertyCommand copyFileNameToOpenAction = new CopyPropertyCommand()
        {
            SourcePath = dataPath,
            SourceName = "FileName",

            DestinationPath = openCommand.GUID,
            DestinationName = "FileName",
        };
        openNode.EnteringActions.Add(copyFileNameToOpenAction, 0);

        SetPropertyCommand setDataPathToOpenAction = new SetPropertyCommand()
        {
            PropertyPath = openCommand.GUID,
            PropertyName = "DataPath",
            PropertyValue = this.GUID
        };
        openNode.EnteringActions.Add(setDataPathToOpenAction, 0);

        CopyPropertyCommand copyResultDataToRefreshRenderAction = new CopyPropertyCommand()
        {
            SourcePath = openCommand.GUID,
            SourceName = "ResultData",
            DestinationPath = refreshCommand.GUID,
            DestinationName = "GraphicsDocument",
        };
        refreshNode.EnteringActions.Add(copyResultDataToRefreshRenderAction, 0);

        return openWorkflow;
    }
    #endregion

    #region Create Event Systems
    /// <summary>
    /// Builds four execution-container systems in the listed order. Each one is added to the
    /// application before InitializeSystem runs on it.
    /// </summary>
    public void AddExecutionContainersSystems(ICommContext context)
    {
        List<IExecutionContainerSystem> systems = new List<IExecutionContainerSystem>();
        systems.Add(createContainerViewSpecExecutionSystem(context));
        systems.Add(createViewSpecExecutionSystem(context));
        systems.Add(createGeometryObjectExecutionSystem(context));
        systems.Add(createSystemObjectsExecutionSystem(context));

        foreach (IExecutionContainerSystem system in systems)
        {
            this.Add(system);
            system.InitializeSystem(context);
        }
    }
    #endregion

    #region Create Event Systems Specifics
    /// <summary>
    /// Builds the ContainerViewSpecs action system with one execution container per view spec type,
    /// matched by the type's full name. Each container plays its actions on run and holds one
    /// AddNewObjectCommand in its passed actions.
    /// </summary>
    protected IExecutionContainerSystem createContainerViewSpecExecutionSystem(ICommContext context)
    {
        ViewSpecBuilderActionSystem actionSystem = new ViewSpecBuilderActionSystem()
        {
            Name = "ContainerViewSpecs",
            IsContainerViewSpec = true
        };

        {
            // Tree items, graphics viewports and message tables get a new MenuViewSpec under the
            // application's ObjectMenus. Menus and menu items instead get a child
            // MenuItemViewSpec.
            CoolSim.ExecutionContainers.ViewSpecExecutionContainer viewSpecContainer =
        new CoolSim.ExecutionContainers.ViewSpecExecutionContainer()
        {
            Name = "TreeItem",
            ForObjectType = typeof(Welvoro.Comm.Gui.ViewSpecs.TreeItemViewSpec).FullName,
            PlayActionsOnRun = true
        };

            actionSystem.Add(viewSpecContainer);


            AddNewObjectCommand createDynamicMenu = new AddNewObjectCommand()
            {
                Name = "NewMenuOnTreeItem",
                NewObjectParentPath = "$(CurrentApplication)/Menus/[0]/ObjectMenus",
                NewObjectPosition = -1,
                NewObjectType = typeof(MenuViewSpec).FullName,
                NewObjectName = "NewDynamicMenu_ForTreeItem"
            };
            viewSpecContainer.PassedActions.Add(createDynamicMenu);
        }

        {
            // Each brace block scopes its own container variable, so the same name can be declared
            // again in the next block.
            CoolSim.ExecutionContainers.ViewSpecExecutionContainer viewSpecContainer =
        new CoolSim.ExecutionContainers.ViewSpecExecutionContainer()
        {
            Name = "Menu",
            ForObjectType = typeof(Welvoro.Comm.Gui.ViewSpecs.MenuViewSpec).FullName,
            PlayActionsOnRun = true
        };

            actionSystem.Add(viewSpecContainer);


            // The new item goes under whatever $(ViewSpecContainer) resolves to when the action
            // runs, not under the shared ObjectMenus path.
            AddNewObjectCommand createDynamicMenuItem = new AddNewObjectCommand()
            {
                Name = "NewChildMenuItem_ForMenu",
                NewObjectParentPath = "$(ViewSpecContainer)",
                NewObjectPosition = -1,
                NewObjectType = typeof(MenuItemViewSpec).FullName,
                NewObjectName = "NewDynamicChildMenuItem_ForMenu"
            };
            viewSpecContainer.PassedActions.Add(createDynamicMenuItem);
        }

        {
            CoolSim.ExecutionContainers.ViewSpecExecutionContainer viewSpecContainer =
        new CoolSim.ExecutionContainers.ViewSpecExecutionContainer()
        {
            Name = "MenuItem",
            ForObjectType = typeof(Welvoro.Comm.Gui.ViewSpecs.MenuItemViewSpec).FullName,
            PlayActionsOnRun = true
        };

            actionSystem.Add(viewSpecContainer);


            AddNewObjectCommand createDynamicMenuItem = new AddNewObjectCommand()
            {
                Name = "NewChildMenuItem_ForMenuItem",
                NewObjectParentPath = "$(ViewSpecContainer)",
                NewObjectPosition = -1,
                NewObjectType = typeof(MenuItemViewSpec).FullName,
                NewObjectName = "NewDynamicChildMenuItem_ForMenuItem"
            };
            viewSpecContainer.PassedActions.Add(createDynamicMenuItem);
        }

        {
            CoolSim.ExecutionContainers.ViewSpecExecutionContainer viewSpecContainer =
        new CoolSim.ExecutionContainers.ViewSpecExecutionContainer()
        {
            Name = "GraphicsViewport",
            ForObjectType = typeof(Welvoro.Comm.Graphics.ViewSpecs.GraphicsViewportViewSpec).FullName,
            PlayActionsOnRun = true
        };

            actionSystem.Add(viewSpecContainer);

            AddNewObjectCommand createDynamicMenuOnViewport = new AddNewObjectCommand()
            {
                Name = "NewMenuOnViewPort",
                NewObjectParentPath = "$(CurrentApplication)/Menus/[0]/ObjectMenus",
                NewObjectPosition = -1,
                NewObjectType = typeof(MenuViewSpec).FullName,
                NewObjectName = "NewDynamicMenu_ForViewport"
            };
            viewSpecContainer.PassedActions.Add(createDynamicMenuOnViewport);
        }

        {
            // This container serves MessageTableViewSpec, and its menu is named
            // NewDynamicMenu_ForMessageTable.
            CoolSim.ExecutionContainers.ViewSpecExecutionContainer viewportContainer =
        new CoolSim.ExecutionContainers.ViewSpecExecutionContainer()
        {
            Name = "MessageTable",
            ForObjectType = typeof(Welvoro.Comm.Gui.ViewSpecs.MessageTableViewSpec).FullName,
            PlayActionsOnRun = true
        };

            actionSystem.Add(viewportContainer);

            AddNewObjectCommand createDynamicMenuOnMessageView = new AddNewObjectCommand()
            {
                Name = "NewMenuOnMessage",
                NewObjectParentPath = "$(CurrentApplication)/Menus/[0]/ObjectMenus",
                NewObjectPosition = -1,
                NewObjectType = typeof(MenuViewSpec).FullName,
                NewObjectName = "NewDynamicMenu_ForMessageTable"
            };
            viewportContainer.PassedActions.Add(createDynamicMenuOnMessageView);
        }

        // The returned system holds all five containers: TreeItem, Menu, MenuItem,
        // GraphicsViewport and MessageTable.
        return actionSystem;
    }
    #endregion
}
