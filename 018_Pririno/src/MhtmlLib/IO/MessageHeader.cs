/*
 * Holds MIME header data: a MessageHeader is one named field with a value and an optional array of
 * HeaderParameter name/value pairs. MhtmlTextWriter.WriteMessageHeader writes one as a line "name:
 * value", then each parameter as a folded continuation ";\r\n\tname=\"value\"".
 */
namespace Pririno.MhtmlLib.IO
{
	/// <summary>
	/// Summary description for MessageHeader.
	/// </summary>
	public class MessageHeader
	{
		#region State Data
		string					m_name;
		string					m_value;
		/// <summary>
		/// Stays null unless assigned. The writer treats null as having no parameters, except for
		/// Content-Type, where it starts an empty list so it can add the boundary.
		/// </summary>
		HeaderParameter[]		m_params;
		#endregion

		public MessageHeader(string name, string data)
		{
			Name = name;
			Value = data;
		}

		#region Data Access
		public string Name
		{
			get
			{
				return m_name;
			}
			set
			{
				m_name = value;
			}
		}
		
		public string Value
		{
			get
			{
				return m_value;
			}
			set
			{
				m_value = value;
			}
		}
		
		public HeaderParameter[] Parameters
		{
			get
			{
				return m_params;
			}
			set
			{
				m_params = value;
			}
		}
		#endregion
	}

	/// <summary>
	/// Summary description for HeaderParameter.
	/// </summary>
	public class HeaderParameter
	{
		#region State Data
		private string m_name;
		private string m_value;
		#endregion

		public HeaderParameter(string name, string data)
		{
			Name = name;
			Value = data;
		}

		#region Data Access
		public string Name
		{
			get
			{
				return m_name;
			}	
			set
			{
				m_name = value;
			}
		}

		public string Value
		{
			get
			{
				return m_value;
			}
			set
			{
				m_value = value;
			}
		}
		#endregion
	}
}
