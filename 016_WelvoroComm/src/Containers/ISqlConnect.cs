/*
 * Declares SQL reads against a library: table row counts, optionally filtered by a where string, a
 * table list, and paged row lists returned as DataTable.
 */
using System.Data;
using System.Collections.Generic;

using Welvoro;
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Containers
{
	public interface ISqlConnect
	{
		int GetCommCount(ILibraryComm library, string tableName, ICommContext context);

		int GetCommCountWhere(ILibraryComm library, string where, string tableName, ICommContext context);

		int GetCommCountFromDB(ILibraryComm library, string tableName, ICommContext context);

		DataTable GetTables(ILibraryComm library, ICommContext context);
		
		/// <summary>
		/// A page is chosen by startRow and maxRows, sorted on sortField in the direction
		/// isAscending gives, and limited to the listed fields.
		/// </summary>
		DataTable GetPagedCommList(ILibraryComm library, int startRow, int maxRows, string sortField, bool isAscending, string tableName, List<string> fields, ICommContext context);

		DataTable GetPagedCommListWhere(ILibraryComm library, int startRow, int maxRows, string sortField, bool isAscending, string where, string tableName, List<string> fields, ICommContext context);
	}

	public enum InsertIntoLibraryAction
	{
		/// <summary>
		/// First member, so a default action is InsertOrFail.
		/// </summary>
		InsertOrFail,
		ReplaceIfExists,
		MergeIfExists
	}
}
