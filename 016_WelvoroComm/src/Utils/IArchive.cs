/*
 * Describes archive access by integer handle: OpenFile returns the handle that the listing, item
 * read and write, Save and CloseFile calls all take, so a file is opened before any of them.
 */
using System.Collections.Generic;
using System.Runtime.Serialization.Formatters.Binary;
using System.IO;

using Microsoft.Win32.SafeHandles;
using System.CodeDom;
using System.Security.Permissions;

using Welvoro.Comm.Extensions;
using Welvoro.Comm.Context;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	public interface IArchive
	{
		int OpenFile(string fileName, bool readOnly);
		void CloseFile(int handle);
		List<string> GetAllItems(int handle);
		StreamReader GetItem(int handle, string itemName);
		void SetItem(int handle, StreamWriter stream, string itemName);
		void Save(int handle);
	}



}
