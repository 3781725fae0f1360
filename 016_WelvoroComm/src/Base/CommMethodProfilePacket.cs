/*
 * Holds a comm, a method name and its argument array, stamped with local time when constructed.
 * Every field is private with getter-only access, and Data returns the same array passed in.
 */
using System;

namespace Welvoro.Comm.Base
{
	public struct CommMethodProfilePacket
	{
		private string m_methodName;
		private object[] m_objects;
		private ICommBase m_comm;
		private DateTime m_time;

		public ICommBase CommObject
		{
			get { return m_comm; }
		}
		public string MethodName
		{
			get { return m_methodName; }
		}
		public DateTime CreationTime
		{
			get { return m_time; }
		}
		public object[] Data
		{
			get { return m_objects; }
		}

		public CommMethodProfilePacket(ICommBase comm, string method, object[] objs)
		{
			m_methodName = method;
			m_objects = objs;
			m_comm = comm;
			m_time = DateTime.Now;
		}
	}
}
