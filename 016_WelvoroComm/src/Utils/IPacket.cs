/*
 * Describes a packet of named entries kept in two string-keyed dictionaries, Data for values and
 * Paths for path strings, with names listed by DataKeys. Entries are read and written by name,
 * either as plain objects or as ICommBase objects, and IsObject and GetComm query a single name.
 * Detatch, Refresh and Rebuild take no arguments, and two methods render the packet as text.
 */
using System.Collections.Generic;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Extensions;

using FirebirdSql.Data.FirebirdClient;

using System.Data.Common;
using System.Reflection;				//used by DataItem
using System.Xml.Serialization;

using System.Collections.Generic;
using System.IO.Compression;
using System.ComponentModel;						//used by SafeTimer
using System.Reflection.Emit;						//used by DataItem
using System.Runtime.Serialization.Formatters.Binary;		//for cloning objects



#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	public interface IPacket
	{
		object GetDataFromName(string keyName);
		void SetDataFromName(string name, object data);
		ICommBase GetObjectFromName(string keyName);
		void SetObjectFromName(string name, ICommBase comm);

		IDictionary<string, string> Paths { get; }
		IDictionary<string, object> Data { get; }
		List<string> DataKeys { get; }

		object GetData(string name);
		string GetPath(string name);
		bool IsObject(string name);
		ICommBase GetComm(string name);

		void Detatch();
		void Refresh();
		void Rebuild();

		string ToStringAddGUIDPaths();
		string ToStringUseCacheKeys();
	}
}
