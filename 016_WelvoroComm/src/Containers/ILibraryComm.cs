/*
 * Declares a library document backed by tables. It holds connection settings, expression-based
 * search, update and delete, inserts, counts, paged queries that return DataTable results, field
 * access per stored document, and table management. Many calls name a catalog string to choose the
 * table.
 */
using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Extensions;
using System;
using System.Collections;
using System.Collections.Generic;
using System.Data;

namespace Welvoro.Comm.Containers
{
	public interface ILibraryComm : IDocumentComm, IGuidComm, IVersionedComm, IContainerComm, ICommBase, ICloneable, IEnumerable<ICommBase>, IEnumerable, IFileConnect
	{
		/// <summary>
		/// The current LibraryPath and OldLibraryPaths are kept as separate strings.
		/// </summary>
		string OldLibraryPaths { get; set; }

		string LibraryPath { get; set; }

		/// <summary>
		/// RefreshConnectionString is the member that refreshes the string; the table and column
		/// prefixes are set separately.
		/// </summary>
		string ConnectionString { get; set; }

		string TablePrefix { get; set; }

		string ColumnPrefix { get; set; }

		IAuthComm Authenticator { get; }

		List<string> SearchInLibrary(IExpressionComm exp, ICommContext context);

		List<string> DeleteFromLibrary(IExpressionComm exp, ICommContext context);

		/// <summary>
		/// The set and where parts are passed as two separate expressions.
		/// </summary>
		List<string> UpdateLibrary(IExpressionComm setExp, IExpressionComm whereExp, ICommContext context);

		/// <summary>
		/// The plural form returns a list of strings; the single form returns one string.
		/// </summary>
		List<string> DeleteGuidsFromLibrary(string catalog, List<string> guids, ICommContext context);

		string DeleteGuidFromLibrary(string catalog, string guid, ICommContext context);

		void RefreshConnectionString(ICommContext context);

		void BuildIndexIfMissing(ICommContext context);

		void InsertInLibrary(string filename, ICommContext context);

		void InsertInLibrary(string catalog, IDocumentComm comm, ICommContext context);

		/// <summary>
		/// The full overload adds the assumeDBisOk flag and an InsertIntoLibraryAction to the
		/// catalog and document.
		/// </summary>
		void InsertInLibrary(string catalog, IDocumentComm comm, bool assumeDBisOk, InsertIntoLibraryAction action, ICommContext context);

		bool VerifyDatabaseIsReadyForComm(string catalog, IDocumentComm comm, ICommContext context);

		void AddTable(string catalog, ICommContext context);

		void AddTable(string catalog, string defaultType, ICommContext context);

		IDocumentComm GetCommFromGuid(string catalog, string guid, ICommContext context);

		List<IDocumentComm> GetCommsFromGuids(string catalog, List<string> guids, ICommContext context);

		List<IDocumentComm> SaveGuidsToDisk(string catalog, List<IDocumentComm> guids, ICommContext context);

		string GetFullGuidPath(string catalog, string guid, ICommContext context);

		/// <summary>
		/// The count comes in three forms: per catalog, by a where expression, or by a list of
		/// property names with a list of values.
		/// </summary>
		int GetCommCount(string catalog, ICommContext context);

		int GetCommCountWhere(IExpressionComm whereExp, ICommContext context);

		int GetCommCountMatch(string catalog, List<string> properties, List<string> values, ICommContext context);

		/// <summary>
		/// Paging is set by startRow and maxRows, and sorting by sortField with isAscending.
		/// </summary>
		DataTable GetPagedCommList(int startRow, int maxRows, string sortField, bool isAscending, string catalog, List<string> fields, ICommContext context);

		DataTable GetPagedCommListWhere(int startRow, int maxRows, string sortField, bool isAscending, IExpressionComm whereExp, List<string> fields, ICommContext context);

		DataTable GetPagedCommListMatch(string catalog, int startRow, int maxRows, string sortField, bool isAscending, List<string> propertiesMatch, List<string> valuesMatch, List<string> fields, ICommContext context);

		DataTable GetCommFields(string catalog, string comm, ICommContext context);

		void SetCommFields(string catalog, string comm, DataTable table, ICommContext context);

		/// <summary>
		/// The second overload takes the document object and a list of field names instead of a
		/// DataTable.
		/// </summary>
		void SetCommFields(string catalog, IDocumentComm commObj, List<string> fields, ICommContext context);

		string GetScript(string catalog, string name, ICommContext context);

		List<string> GetTableNamesList(ICommContext context);

		void Publish(ICommContext context);

		/// <summary>
		/// GetTableNames returns a single string, while GetTableNamesList returns a list.
		/// </summary>
		string GetTableNames(ICommContext context);

		ILibraryTableComm GetTable(string name, ICommContext context);

		/// <summary>
		/// GetTable looks up a table by name, while GetTableByTableName looks it up by its table
		/// name.
		/// </summary>
		ILibraryTableComm GetTableByTableName(string name, ICommContext context);

		/// <summary>
		/// The new name comes first and the old name second.
		/// </summary>
		void RenameTable(string newName, string oldName, ICommContext context);

		bool HasTable(string tableName, ICommContext context);
	}
}
