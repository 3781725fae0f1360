/*
 * Panel for choosing a library: a group selector offers an "open library.xml" file chooser, a "new
 * library directory" chooser and, when ShowURL is set, a URL box. All of them share this spec's
 * GUID as data path. initializeSpec registers a GroupChoiceSelection data item for that GUID.
 * HandleCommandEvent turns matching selector events into a targeted LibrarySelected command.
 * PerformLibraryAction acts on the selected choice's index to load or create a library and then
 * fires the same command. buildSpec must run before PerformLibraryAction, because it creates
 * m_choices.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.ComponentModel;
using System.IO;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Gui.Interfaces;
using Welvoro.Comm.Gui.ViewSpecs;
using Welvoro.Comm.Specs;

namespace Welvoro.Comm.Gui.ViewSpecGroups
{
    /// <summary>
    /// The Library Item Search View.
    /// </summary>
    public class LibraryItemSearchViewSpec : PanelViewSpec
    {
        /// <summary>
        /// Created in buildSpec and replaced on each rebuild. It is null until the first build.
        /// </summary>
        private GroupSelectorViewSpec m_choices = null;
        private bool m_showUrl = false;
        #region Properties

        [StateProperty(FieldTypes.Boolean)]
        [Category("ListManagerViewSpec")]
        [Description("show url")]
        /// <summary>
        /// Gets or sets whether the URL path choice is shown.
        /// </summary>
        public virtual bool ShowURL
        {
            get { return m_showUrl; }
            set { m_showUrl = value; }
        }
        #endregion Properties
        #region Constructors

        public LibraryItemSearchViewSpec()
        {
        }

        #endregion Constructors
        #region Public Methods

        protected override void initializeSpec(ICommContext context)
        {
            base.initializeSpec(context);
            // Registers the same "GroupChoiceSelection" name and GUID that HandleCommandEvent
            // tests.
            context.CurrentApplication.GetDataSystem(context).AddDataItem("GroupChoiceSelection", "LibraryItemSearchPanel", GUID,
                context);
        }
        public void PerformLibraryAction(ICommContext context)
        {
            // The index is the child's position in the selector. The cases rely on the order of
            // the Add calls in buildSpec: 0 is Find Library and 1 is Library Path.
            int index = m_choices.SelectedIndex;
            IValueSpec<string> commInQuestion = m_choices.GetCommChildren<IValueSpec<string>>(false)[index];
            switch (index)
            {
                case 0:
                    {
                        string path = commInQuestion.ProxyStringValue;
                        if (!string.IsNullOrEmpty(path))
                        {
                            // A library is loaded only if the path ends in "library.xml" and the
                            // file exists. Otherwise nothing happens. Its directory becomes
                            // LibraryPath, so "libs/a/library.xml" gives "libs/a".
                            if (path.EndsWith("library.xml") && File.Exists(path))
                            {
                                ILibraryComm library = (ILibraryComm)CommFactory.LoadCommFromDisk(path, context);
                                library.LibraryPath = System.IO.Path.GetDirectoryName(path);
                                context.CurrentMainApplication.AddLibrary(library);
                                FireLibrarySelected(library.Name, true);
                            }
                        }
                    }
                    break;
                case 1:
                    {
                        string path = commInQuestion.LastRawValue;
                        if (!string.IsNullOrEmpty(path))
                        {
                            // Splits off the last path segment as the library name and rejoins the
                            // rest as the parent directory. For example, "data/libs/Mine" gives
                            // the name "Mine" and the parent "data/libs". A path ending in a
                            // separator gives an empty name.
                            List<string> container = path.Split(System.IO.Path.DirectorySeparatorChar).ToList();
                            string name = container[container.Count - 1];
                            container.RemoveAt(container.Count - 1);
                            path = string.Join(System.IO.Path.DirectorySeparatorChar.ToString(), container.ToArray());
                            // The parent directory is created before CreateLibrary is called.
                            if (!Directory.Exists(path))
                            {
                                Directory.CreateDirectory(path);
                            }
                            context.CurrentMainApplication.CreateLibrary(name, path, true, context);
                            FireLibrarySelected(name, true);
                        }
                    }
                    break;
            }
        }
        /// <summary>
        /// The base implementation of the command entry. This method should be callable directly by the system.
        /// </summary>
        /// <param name="sender">The sending object for the command</param>
        /// <param name="args">The Arguments required for the command</param>
        public override void HandleCommandEvent(ICommBase sender, CommandEventArgs args)
        {
            // Only GroupChoiceSelection commands from a GroupSelectorViewSpec whose DataPath is
            // this GUID are handled here, and they report SelectedId as the library name.
            // Everything else goes to the base class.
            if (args.CommandName == "GroupChoiceSelection" &&
                sender is GroupSelectorViewSpec gss && gss.DataPath == GUID)
            {
                FireLibrarySelected(SelectedId, true);
            }
            else
            {
                base.HandleCommandEvent(sender, args);
            }
        }
        public ILibraryComm OpenLibrary(string path, ICommContext context)
        {
            return null;
        }
        public ILibraryComm CreateLibrary(string path, ICommContext context)
        {
            return null;
        }

        #endregion Public Methods
        /// <summary>
        /// Returns true whatever the base activation returns.
        /// </summary>
        protected override bool  activate(ICommContext context)
        {
            base.activate(context);
            return true;
        }
        #region Protected Methods

        protected override void  buildSpec(Welvoro.Comm.Context.ICommContext context)
        {
            // Clearing first keeps a rebuild from adding a second set of children.
            Clear<IViewSpec>();
            m_choices = new GroupSelectorViewSpec();
            m_choices.Name = "SelectLibrary";
            m_choices.DataPath = GUID;
            Add(m_choices);
            FileViewSpec fvs = new FileViewSpec();
            fvs.Name = "Find Library";
            fvs.Label = "Find Library:";
            fvs.FileViewType = FileViewSpecType.OpenFile;
            fvs.FilterString = "Library Descriptors (*.xml)|*.xml";
            fvs.FileName = "library.xml";
            fvs.DataPath = GUID;
            // Add order sets the indexes that PerformLibraryAction switches on.
            m_choices.Add(fvs);
            FileViewSpec newpath = new FileViewSpec();
            newpath.Name = "Library Path";
            newpath.Label = "New Library Path:";
            newpath.FileViewType = FileViewSpecType.ChooseDirectory;
            newpath.DataPath = GUID;
            m_choices.Add(newpath);
            // The URL entry becomes index 2, and PerformLibraryAction's switch has no case for
            // that index.
            if (ShowURL)
            {
                TextBoxAndButtonViewSpec ub = new TextBoxAndButtonViewSpec();
                ub.Name = "URL Path";
                ub.Label = "URL Path:";
                ub.DataPath = GUID;
                m_choices.Add(ub);
            }
        }
	public virtual void FireLibrarySelected(string name, bool fireEvent) 
	{ 	
		Dictionary<string,object> args = new Dictionary<string,object>(); 
		args["LibraryName"] = name;
		// The target is built from CurrentContext, and the event is sent in Targeted mode.
		// fireEvent is passed to FireEvent unchanged.
		string target = buildTarget("LibrarySelected", CurrentContext);
		CommandEventArgs event_args = new CommandEventArgs("LibrarySelected", target, CurrentContext, args,"", CommandMode.Targeted);
		FireEvent(event_args, fireEvent);
         }

         #endregion Protected Methods

    }
}
