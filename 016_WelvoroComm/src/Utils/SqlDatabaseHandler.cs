/*
 * SQL Server implementation of IDatabaseConnect. It builds connection strings and hands out
 * SqlConnection and SqlCommand objects, which AddWithValue later casts back to SqlCommand. It
 * reads the server version and the names of base tables, maps FieldTypes to column types, and
 * renders values as SQL literals. It also emits select and sort fragments that keep literal
 * {tableName} and {columnPrefix} tokens for later substitution.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Data.Common;
using System.Data.SqlClient;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;
using Welvoro.Comm.Extensions;

namespace Welvoro.Comm.Utils
{
    public class SqlDatabaseHandler : IDatabaseConnect
    {
        public string InstallDBResourceId { get { return "Install.SqlDataProvider"; } }
        public string UninstallDBResourceId { get { return "Uninstall.SqlDataProvider"; } }
        public string DBO { get { return "[dbo]."; } }
        /// <summary>
        /// GO is a batch separator recognised by SQL Server tools, not a T-SQL statement the server
        /// itself executes.
        /// </summary>
        public string GoStatement { get { return "GO"; } }

        public string UpdateConnectionStringDBPath(ILibraryComm lib)
        {
            // Parsing and re-emitting through the builder returns the same settings in the
            // builder's own formatting, and throws on keywords it does not know.
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(lib.ConnectionString) { };
            return builder.ToString();
        }

        public void CreateDatabase(string connectionString, bool overwrite)
        {
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connectionString);
        }

        public string GetDatabaseVersion(string connectionString)
        {
            string version = null;
            // The connection must be open before ServerVersion can be read; the using block
            // disposes it even if Open throws.
            using (SqlConnection connection = new SqlConnection(connectionString)) {
                connection.Open();
                version = connection.ServerVersion;
                connection.Close();
            }

            return version;
        }

        public string GetConnectionString(Dictionary<string, string> parameters)
        {
            // Each of the three keys must be present, or the indexer throws KeyNotFoundException.
            // For example, username "app", password "pw" and datasource "srv" give "Data
            // Source=srv;User ID=app;Password=pw".
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder() {
                UserID = parameters["username"],
                Password = parameters["password"],
                DataSource = parameters["datasource"]
            };
            return builder.ToString();
        }

        public DbConnection GetConnection(string connectionString)
        {
            return new SqlConnection(connectionString);
        }

        public DbCommand GetCommand()
        {
            return new SqlCommand();
        }

        public List<string> GetTableNames(DbConnection connection)
        {
            // Open requires the passed connection to be closed beforehand; the method closes it
            // again before returning.
            connection.Open();
            List<string> items = new List<string>();
            List<Dictionary<string, string>> all_values = new List<Dictionary<string, string>>();
            System.Data.DataTable tables = connection.GetSchema("Tables");
            // Each schema row is first copied into a dictionary of column name to string value, so
            // that the filter below can look columns up by name.
            foreach (System.Data.DataRow row in tables.Rows) {
                Dictionary<string, string> dict = new Dictionary<string, string>();
                foreach (System.Data.DataColumn column in tables.Columns) {
                    dict[column.ColumnName] = row[column].ToString();
                }
                all_values.Add(dict);
            }
            foreach (Dictionary<string, string> vals in all_values) {
                // Only BASE TABLE rows are kept, so views listed in the same schema are left out.
                if (vals["TABLE_TYPE"] == "BASE TABLE")
                    items.Add(vals["TABLE_NAME"]);
            }
            connection.Close();
            return items;
        }

        public void AddWithValue(DbCommand command, string name, object value)
        {
            ((SqlCommand)command).Parameters.AddWithValue(name, value);
        }

        public bool HasDatabase(string connectionString)
        {
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connectionString);
            return true;
        }

        public bool CopyDatabase(string sourceFile, string connectionString)
        {
            return false;
        }

        public void DropDatabase(string connectionString)
        {
            SqlConnectionStringBuilder builder = new SqlConnectionStringBuilder(connectionString);
        }

        /// <summary>
        /// Returns type from a FieldTypes value
        /// </summary>
        /// <param name="type">FieldTypes value</param>
        /// <returns></returns>
        public string GetFieldType(FieldTypes type)
        {
            string field = "";
            switch (type) {
                case FieldTypes.Boolean:
                    field = "BIT";
                    break;
                case FieldTypes.GUID:
                    // 36 characters fit a GUID in its hyphenated text form: 32 hex digits plus 4
                    // hyphens.
                    field = "VARCHAR(36)";
                    break;
                case FieldTypes.String10:
                    field = "VARCHAR(10)";
                    break;
                case FieldTypes.String20:
                    field = "VARCHAR(20)";
                    break;
                case FieldTypes.String50:
                    field = "VARCHAR(50)";
                    break;
                case FieldTypes.String255:
                    field = "VARCHAR(255)";
                    break;
                case FieldTypes.Date:
                    field = "DATETIME";
                    break;
                case FieldTypes.Double:
                    field = "FLOAT";
                    break;
                case FieldTypes.Integer:
                    field = "BIGINT";
                    break;
                case FieldTypes.Text:
                    field = "TEXT";
                    break;
                default:
                    // Any FieldTypes value without its own case falls back to VARCHAR(255), the
                    // same as String255.
                    field = "VARCHAR(255)";
                    break;
            }
            return field;
        }

        public string GetSQLDataString(object value, FieldTypes type)
        {
            string sql = string.Empty;
            switch (type) {
                case FieldTypes.Boolean:
                    // The value must be a boxed bool; unboxing null throws.
                    return sql + (((bool)value) ? "1" : "0");
                case FieldTypes.Double:
                    // Round-trip format using the invariant culture, so 1234.56789
                    // becomes "1234.56789".
                    return sql + string.Format(System.Globalization.CultureInfo.InvariantCulture, "{0:R}", (double)value);
                case FieldTypes.Integer:
                    // Unboxing requires a boxed int, so a boxed long throws InvalidCastException;
                    // the format "{0:0}" prints 42 as "42".
                    return sql + string.Format("{0:0}", (int)value);
                default:
                    // Every other type becomes a quoted string literal, and null becomes the empty
                    // literal ''.
                    if (value == null) { return sql + "''"; }
                    // Each single quote is doubled, so O'Brien becomes 'O''Brien'.
                    return sql + "'" + value.ToString().Replace("'", "''") + "'";
            }
        }

        /// <summary>
        /// Returns the extra information placed in the select table. 
        /// This is appended to the selection and used to ensure we 
        /// don't have ambiguous column names
        /// </summary>
        /// <param name="fieldName">Name of the FieldTypes value</param>
        /// <param name="type">FieldTypes value</param>
        /// <returns></returns>
        public string GetReturnFieldInfo(string fieldName, FieldTypes type)
        {
            return string.Empty;
        }

        /// <summary>
        /// Gets an alias for the selected field. This is to assist when 
        /// using two tables that have identical field names
        /// </summary>
        /// <param name="fieldName"></param>
        /// <returns></returns>
        public string GetSelectFieldInfo(string fieldName)
        {
            // Braces inside the arguments are not format items, so the tokens stay literal. For
            // example, "Title" gives "{tableName}.{columnPrefix}TitleName," followed by a newline.
            return string.Format("{0}.{1}{2}Name,{3}", "{tableName}", "{columnPrefix}", fieldName, Environment.NewLine);
        }

        /// <summary>
        /// Returns the info to be used in the 'INTO' statement
        /// </summary>
        /// <param name="fieldName"></param>
        /// <returns></returns>
        public string GetIntoFieldInfo(string fieldName)
        {
            return string.Empty;
        }

        /// <summary>
        /// Returns the column of the field, as GetSelectFieldInfo names it, with the sort direction.
        /// </summary>
        public string GetSortInfo(string fieldName, bool isAscending)
        {
            // This mirrors GetSelectFieldInfo without the comma and newline, so "Title" with
            // isAscending false gives "{tableName}.{columnPrefix}TitleName DESC".
            return string.Format("{0}.{1}{2}Name {3}", "{tableName}", "{columnPrefix}", fieldName, isAscending ? "ASC" : "DESC");
        }

        /// <summary>
        /// Returns whether or not to include the prefix specified in the query
        /// </summary>
        /// <returns></returns>
        public bool IncludePrefixInExpression()
        {
            return true;
        }

        public string QuoteIdentifier(string name)
        {
            return name;
        }

    }
}
