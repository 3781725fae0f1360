/*
 * A library of ICommandBase items that also stores a KeepThreshold, 8 by default. AddAction
 * appends the command and returns the same instance, and GetPlayableAction returns its argument
 * unchanged. GetPlayableActions returns an empty list whatever filters it is given, and no method
 * here reads the context.
 */
using System.Collections.Generic;

using Welvoro.Comm.Utils;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;

namespace Welvoro.Comm.Extensions
{
	public class ActionLogLibrary : ApplicationLibraryComm<ICommandBase>
	{
		private int m_keepThreshold = 8;
		[StateProperty( FieldTypes.Integer )]
		public virtual int KeepThreshold
		{
			get {
				return m_keepThreshold;
			}
			set {
				m_keepThreshold = value;
			}
		}

		public ICommandBase AddAction(ICommandBase action, ICommContext context)
		{
			this.Add(action);
			return action;
		}

		public ICommandBase GetPlayableAction(ICommandBase action, ICommContext context)
		{
			return action;
		}

		public List<ICommandBase> GetPlayableActions(List<string> typesWant,
			List<string> typesExclude, bool isAscending, int maxNumber, ICommContext context)
		{
			// A new list is made on each call, so callers can change it without affecting one
			// another.
			return new List<ICommandBase>();
		}
	}
}
