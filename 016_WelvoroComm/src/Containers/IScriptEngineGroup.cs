/*
 * Declares a script-running document. An expression runs with named variables, and the value of
 * retVariableName comes back either as object or typed through RunGenericExpression<T>.
 * AddFinalResults takes a name, results and a description.
 */
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Containers
{
	public interface IScriptEngineGroup : IDocumentComm
	{
		IContainerComm OutFinal { get; }

		void AddFinalResults(string name, string results, string desc, ICommContext context);

		object RunExpression(string exp, Dictionary<string, object> variables, string retVariableName, ICommContext context);

		T RunGenericExpression<T>(string exp, Dictionary<string, object> variables, string retVariableName, ICommContext context);
	}
}
