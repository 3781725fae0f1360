namespace Welvoro.CoolSim.Scripts
{
	/// <summary>
	/// Reads the rule data items a script is run with.
	/// </summary>
	internal static class RuleAid
	{
		/// <summary>
		/// The rule action ("RuleAction" data item) as text; empty when there is none.
		/// </summary>
		public static string Action(object ruleAction)
		{
			return ruleAction == null ? "" : ruleAction.ToString();
		}
	}
}
