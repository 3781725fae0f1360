/*
 * Abstracts one database provider. It builds connection strings; checks, creates, drops and copies
 * a database and reads its version; and hands out ADO.NET connections and commands. It also
 * produces the provider's SQL text for field types, literal values, select, into and sort clauses,
 * and quoted identifiers.
 */
using System.Collections.Generic;
using System.Data.Common;

using Welvoro.Comm.Base;
using Welvoro.Comm.Containers;

#pragma warning disable 1591

namespace Welvoro.Comm.Utils
{
	public interface IDatabaseConnect
	{
		string InstallDBResourceId { get; }
		string UninstallDBResourceId { get; }
		string DBO { get; }
		string GoStatement { get; }

		string UpdateConnectionStringDBPath(ILibraryComm lib);
		string GetConnectionString(Dictionary<string, string> parameters);
		bool HasDatabase(string connectionString);
		void DropDatabase(string connectiocnString);
		void CreateDatabase(string connectionString, bool overwrite);
		bool CopyDatabase(string sourceFile, string connectionString);
		string GetDatabaseVersion(string connectionString);
		/// <summary>
		/// Table names are read through a connection the caller already holds, unlike the
		/// database-level calls, which take a connection string.
		/// </summary>
		List<string> GetTableNames(DbConnection connection);
		DbConnection GetConnection(string connectionString);
		DbCommand GetCommand();
		void AddWithValue(DbCommand command, string name, object value);
		string GetFieldType(FieldTypes type);
		string GetSQLDataString(object value, FieldTypes type);
		string GetReturnFieldInfo(string fieldName, FieldTypes type);
		string GetSelectFieldInfo(string fieldName);
		string GetIntoFieldInfo(string fieldName);
		string GetSortInfo(string fieldName, bool isAscending);
		bool IncludePrefixInExpression();
		string QuoteIdentifier(string name);
	}
}
