/*
 * Launches a file with a working directory and argument string, each of which may hold templates
 * expanded by TemplateComm.RunTemplate. run takes the three values from the properties, then a
 * container sender, then args.Data, and calls doRunProcess only when a file name results. The base
 * command packs them into a container of named StringComm values and passes it, with a
 * ProcessComm, to the ThreadHandler's AddAndRun. RunProcessDisconnectedCommand instead launches
 * the file on the calling thread and discards the result.
 */
using System;
using System.Windows.Forms;
using System.Diagnostics;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;
using System.IO;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

using Welvoro.Comm.Utils;
using System.ComponentModel;

namespace Welvoro.Comm.Commands
{
	public class RunProcessCommand : ModelCommand
	{
		/// <summary>
		/// Defaults are empty strings, so an unset ProcessFileName counts as absent in run.
		/// </summary>
		string m_filename = String.Empty;
		string m_args = String.Empty;
		bool m_redirectInput = false;
		bool m_redirectError = false;
		string m_working = String.Empty;

		[StateProperty(FieldTypes.Boolean)]
		public bool RedirectInput
		{
			get
			{
				return m_redirectInput;
			}
			set
			{
				m_redirectInput = value;
			}
		}

		[StateProperty(FieldTypes.Boolean)]
		public bool RedirectError
		{
			get
			{
				return m_redirectError;
			}
			set
			{
				m_redirectError = value;
			}
		}



		[StateProperty(FieldTypes.Text), Category("RunProcessCommand"),Description("")]
		public string ProcessArgs
		{
			get
			{
				return m_args;
			}
			set
			{
				m_args = value;
			}
		}

		[StateProperty(FieldTypes.Text), Category("RunProcessCommand"),Description("")]
		public string ProcessFileName
		{
			get
			{
				return m_filename;
			}
			set
			{
				m_filename = value;
			}
		}




		[StateProperty(FieldTypes.Text), Category("RunProcessCommand"),Description("")]
		public string WorkingDir
		{
			get
			{
				return m_working;
			}
			set
			{
				m_working = value;
			}
		}

		#region Constructor

		public RunProcessCommand()
		{
			CommandKey = "RunProcess";
		}


		#endregion

		#region Methods

		#region Run

		protected override void run(ICommBase sender, CommandEventArgs args)
		{
			string workingDir = WorkingDir;
			string filename = ProcessFileName;
			string processArgs = ProcessArgs;

			if (sender is IContainerComm)
			{
				object value = sender.GetPropertyOrAtomValue("WorkingDir", false);
				if (value is string)
					workingDir = (string)value;

				value = sender.GetPropertyOrAtomValue("ProcessFileName", false);
				if (value is string)
				{
					filename = (string)value;
				}

				value = sender.GetPropertyOrAtomValue("ProcessArgs", false);
				if (value is string)
				{
					processArgs = (string)value;
				}


			}

			// args.Data is read only when neither the properties nor the sender gave a file name.
			// Its entries then replace all three values, including a working directory or
			// arguments set earlier.
			if (String.IsNullOrEmpty(filename))
			{
				if (args.Data.ContainsKey("WorkingDir"))
				{
					workingDir = (string)args.Data["WorkingDir"];
				}
				if (args.Data.ContainsKey("ProcessFileName"))
				{
					filename = (string)args.Data["ProcessFileName"];
				}
				if (args.Data.ContainsKey("ProcessArgs"))
				{
					processArgs = (string)args.Data["ProcessArgs"];
				}
			}

			// With no file name from any source the command does nothing.
			if (!String.IsNullOrEmpty(filename))
			{
				doRunProcess(filename, workingDir, processArgs, args.Context);

			}

		}
		protected virtual void doRunProcess(string filename, string workingDir, string processArgs, ICommContext context)
		{
			// Create and run specialized thread for handling process.
			IContainerComm container = new SimpleContainerComm();
			// The container and the thread both take this command's Name. ProcessFileName is
			// always added, while WorkingDir and ProcessArgs are added only when non-empty before
			// expansion, so a template that expands to empty still adds an entry.
			container.Name = Name;

			StringComm procFileName = new StringComm();
			procFileName.Name = "ProcessFileName";
			procFileName.Value = TemplateComm.RunTemplate(filename, context);
			container.Add(procFileName);


			if (!String.IsNullOrEmpty(workingDir))
			{
				StringComm procDir = new StringComm();
				procDir.Name = "WorkingDir";
				procDir.Value = TemplateComm.RunTemplate(workingDir, context);
				container.Add(procDir);
			}
			if (!String.IsNullOrEmpty(processArgs))
			{
				StringComm procArgs = new StringComm();
				procArgs.Name = "ProcessArgs";
				procArgs.Value = TemplateComm.RunTemplate(processArgs, context);
				container.Add(procArgs);

			}

			PushReporter(context);
			ProcessComm thread = new ProcessComm();
			thread.Name = Name;
			context.CurrentApplication.ThreadHandler.AddAndRun(thread, container, context);


		}
		#endregion
		#endregion
	}

	/// <summary>
	/// Launches the file directly, with no container, reporter or ProcessComm thread.
	/// </summary>
	public class RunProcessDisconnectedCommand : RunProcessCommand
	{

		#region Constructor
		public RunProcessDisconnectedCommand()
		{
			CommandKey = "RunProcessDisconnected";
		}


		#endregion
		protected override void doRunProcess(string filename, string workingDir, string processArgs, ICommContext context)
		{
			// The process-wide current directory is switched to the expanded working directory
			// around the launch, which affects every thread meanwhile. On Unix the arguments are
			// not passed at all; otherwise empty or null arguments go to Process.Start unexpanded.
			string oldWorkingDir = Environment.CurrentDirectory;
			if (!String.IsNullOrEmpty(workingDir))
			{
				Directory.SetCurrentDirectory(TemplateComm.RunTemplate(workingDir, context));
			}

			// Mono opens no document, link or mail address itself; elsewhere than Windows the
			// desktop's opener does.
			if (Environment.OSVersion.Platform == PlatformID.Unix)
				FileUtilities.OpenWithDesktop(TemplateComm.RunTemplate(filename, context));
			else
				Process.Start(TemplateComm.RunTemplate(filename, context), String.IsNullOrEmpty(processArgs) ? processArgs : TemplateComm.RunTemplate(processArgs, context));

			// Restores the saved directory only when it was changed.
			if (!String.IsNullOrEmpty(workingDir))
			{
				Directory.SetCurrentDirectory(oldWorkingDir);
			}
		}
	}


}
