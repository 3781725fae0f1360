/*
 * A template atom that treats any non-blank value as script and offers a static one-shot runner
 * bound to the common script engine.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Singletons;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Atoms {
	public class ScriptComm : TemplateComm, Welvoro.Comm.Atoms.IScriptComm {
		public ScriptComm() {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		public ScriptComm(string script): base(script) {
			IsDatabaseField = true;
			m_spec.AtomType = Welvoro.Comm.Specs.AtomSpecTypes.StringType;
		}

		#region Static member(s)
		public static string RunScript(string script, ICommContext context) {
			// This is where we run temporary scripts into the common engine only
			ScriptComm comm = new ScriptComm();
			comm.Name = "Static Script";
			// The engine name is fixed here, so the static runner uses the "Common" engine
			// whatever the script.
			comm.ScriptEngineName = "Common";
			comm.Value = script;

			return comm.Process(context);
		}
		#endregion

		#region Public Methods
		[LaunchableMethod("Script")]
		public override string ProcessScript(string script, ICommContext context) {
			// Only re-exposes the base processing as a launchable method; the result is the base
			// result.
			return base.ProcessScript(script, context);
		}
		#endregion

		#region Internal/Protected Methods
		protected override bool isScriptText(string text) {
			// Null, empty or whitespace-only text is not script; any other text is treated as
			// script.
			return !string.IsNullOrWhiteSpace(text);
		}
		#endregion

		#region Properties
		private string m_resultPath;
		[StateProperty(FieldTypes.Text)]
		public string ResultValuePath {
			get { return m_resultPath; }
			set { m_resultPath = value; }
		}
		#endregion
	}
}
