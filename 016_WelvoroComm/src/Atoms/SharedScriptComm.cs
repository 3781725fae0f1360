/*
 * A script atom that carries a group name and an initialization flag. At this level script
 * processing yields an empty string and engine setup returns at once; both are virtual, as is the
 * flag query, so subclasses can replace them.
 */
using Welvoro.Comm;
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Atoms {
	/// <summary>
	/// A script that has the ability to access other members of the scripts created under that specific context
	/// </summary>
	public class SharedScriptComm : ScriptComm, Welvoro.Comm.Atoms.ISharedScriptComm {
		public SharedScriptComm() {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		public SharedScriptComm(string script): base(script) {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		private string m_resultPath;
		private bool m_isInitialized = false;
		private string m_scriptGroup;

		[StateProperty(FieldTypes.Text)]
		public string ScriptGroup {
			get { return m_scriptGroup; }
			set { m_scriptGroup = value; }
		}

		[LaunchableMethod("SharedScript")]
		public virtual bool GetIsInitialized(ICommContext context) {
			// Reports the flag, which starts false.
			return m_isInitialized;
		}

		[LaunchableMethod("SharedScript")]
		public virtual void InitializeScriptEngine(ICommContext context) {
			return;
		}

		#region Static member(s)
		public static string RunScript(string script, string group, ICommContext context) {
			SharedScriptComm comm = new SharedScriptComm();
			comm.Name = "Temporary Script";
			comm.Value = script;

			// Unlike ScriptComm.RunScript, no engine name is set on this temporary object before
			// it is processed.
			return comm.Process(context);
		}
		#endregion

		#region Public Methods
		[LaunchableMethod("Template")]
		public override string ProcessScript(string script, ICommContext context) {
			// Any script text passed to this override gives an empty string, whatever it contains.
			return string.Empty;
		}
		#endregion

	}
}
