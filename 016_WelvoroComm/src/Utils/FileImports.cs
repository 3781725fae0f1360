using System;
using System.ComponentModel;
using System.Data;
using System.Windows.Forms;
using System.Security;
using System.Security.Policy;
using System.Security.Permissions;
using Microsoft.Win32;
using System.Linq;

using Welvoro.Comm.Base;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	/// <summary>
	/// An event is raised when the client sends a command to the server
	/// </summary>
	public delegate void ClientCommandEventHandler(Object sender, string command);
	/// <summary>
	/// An event is raised when the server sends a response back to the client
	/// </summary>
	public delegate void ServerResponseEventHandler(Object sender, string response);
	/// <summary>
	/// An event is raised when the server authenticates a user
	/// </summary>
	public delegate void AuthenticateEventHandler(Object sender, string userName);
	/// <summary>
	/// An event is raised when the client connects to the server
	/// </summary>
	public delegate void ConnectEventHandler(Object sender, string Server, int Port);
	/// <summary>
	/// An event is raised when the client disconnects from the server
	/// </summary>
	public delegate void DisconnectEventHandler(Object sender, string Server);
	/// <summary>
	/// An event is raised when the data is transfered
	/// </summary>
	public delegate void DataTransferEventHandler(Object sender);
	/// <summary>
	/// An event is raised when the data is received
	/// </summary>
	public delegate void DataReceivingEventHandler(Object sender);
	/// <summary>
	/// An event is raised for console output
	/// </summary>
	public delegate void ConsoleEventHanlder(Object sender, ConsoleEventArgs args);

	/// <summary>
	/// HIGH is member 0, so an uninitialized priority reads as HIGH rather than NORMAL.
	/// </summary>
	public enum MailSendPriority
	{
		HIGH, NORMAL, LOW
	};

	/// <summary>
	/// MailEncoding enum used to determine which encoding  to use.
	/// </summary>
	public enum MailEncodingType
	{
		/// <summary>
		/// PLAINTEXT is member 0 and therefore the default when no encoding is set.
		/// </summary>
		PLAINTEXT,
		HTML
	};													//enumerators for type of message send (HTML, Plain text)

	/// <summary>
	/// XML is member 0 and the default import type.
	/// </summary>
	public enum ImportType
	{
		XML, CommaDelimList, XMLDocComm
	};

	/// <summary>
	/// Flags: several values can be set at once, so test bits with a mask, not equality.
	/// </summary>
	[Flags]
	enum ConnectionState : int
	{
		INTERNET_CONNECTION_MODEM = 0x1,
		INTERNET_CONNECTION_LAN = 0x2,
		INTERNET_CONNECTION_PROXY = 0x4,
		/// <summary>
		/// The values skip 0x8, so that bit never carries a meaning here.
		/// </summary>
		INTERNET_RAS_INSTALLED = 0x10,
		INTERNET_CONNECTION_OFFLINE = 0x20,
		INTERNET_CONNECTION_CONFIGURED = 0x40
	}

}
