using System;
using System.Collections.Generic;
using System.Data.Common;
using System.Globalization;
using System.IO;
using FirebirdSql.Data.FirebirdClient;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Base;

namespace Welvoro.Comm.Utils
{
    /// <summary>
    /// Firebird implementation of IDatabaseConnect, built on FirebirdSql.Data.FirebirdClient. Each
    /// library keeps its database in the file "&lt;library name&gt;.fdb" in its library folder. A
    /// connection string that names a data source goes to that Firebird server, else the embedded
    /// engine of the installed Firebird client opens the file; user and password come from the
    /// connection string, else from the ISC_USER and ISC_PASSWORD environment variables Firebird's
    /// own tools read.
    /// </summary>
    public class FirebirdDatabaseHandler : IDatabaseConnect
    {
        public string InstallDBResourceId { get { return "Install.SqlDataProvider"; } }
        public string UninstallDBResourceId { get { return "Uninstall.SqlDataProvider"; } }
        /// <summary>
        /// Firebird has no owner prefix for its objects.
        /// </summary>
        public string DBO { get { return string.Empty; } }
        public string GoStatement { get { return "GO"; } }

        private static FbConnectionStringBuilder getBuilder(string connectionString)
        {
            FbConnectionStringBuilder builder = new FbConnectionStringBuilder(connectionString ?? string.Empty);
            // Without a server named, the database file is opened in process by Firebird's
            // embedded engine, with the rights of the user running the program.
            if (string.IsNullOrEmpty(builder.DataSource) && builder.ServerType == FbServerType.Default)
            {
                builder.ServerType = FbServerType.Embedded;
                if (Environment.OSVersion.Platform == PlatformID.Unix)
                    builder.ClientLibrary = "libfbclient.so.2";
            }
            if (string.IsNullOrEmpty(builder.UserID))
                builder.UserID = Environment.GetEnvironmentVariable("ISC_USER") ?? "SYSDBA";
            if (string.IsNullOrEmpty(builder.Password))
                builder.Password = Environment.GetEnvironmentVariable("ISC_PASSWORD") ?? string.Empty;
            if (string.IsNullOrEmpty(builder.Charset) || builder.Charset == "NONE")
                builder.Charset = "UTF8";
            // Each connection detaches as it closes: the embedded engine can spin for good when a
            // pool detaches its last idle attachment from a worker thread at exit.
            builder.Pooling = false;
            return builder;
        }

        public string UpdateConnectionStringDBPath(ILibraryComm lib)
        {
            FbConnectionStringBuilder builder = getBuilder(lib.ConnectionString);
            if (!string.IsNullOrEmpty(lib.LibraryPath))
                builder.Database = System.IO.Path.Combine(lib.LibraryPath, lib.Name + ".fdb");
            return builder.ToString();
        }

        public string GetConnectionString(Dictionary<string, string> parameters)
        {
            FbConnectionStringBuilder builder = new FbConnectionStringBuilder();
            string value;
            if (parameters.TryGetValue("username", out value)) builder.UserID = value;
            if (parameters.TryGetValue("password", out value)) builder.Password = value;
            if (parameters.TryGetValue("datasource", out value)) builder.DataSource = value;
            if (parameters.TryGetValue("database", out value)) builder.Database = value;
            // MainApplicationComm.CreateLibrary names the library folder and the database name.
            string path, dbName;
            if (parameters.TryGetValue("path", out path) && parameters.TryGetValue("dbName", out dbName))
                builder.Database = System.IO.Path.Combine(path, dbName + ".fdb");
            return getBuilder(builder.ToString()).ToString();
        }

        public bool HasDatabase(string connectionString)
        {
            try
            {
                using (FbConnection connection = new FbConnection(getBuilder(connectionString).ToString()))
                {
                    connection.Open();
                    connection.Close();
                }
                return true;
            }
            catch (FbException)
            {
                return false;
            }
        }

        public void DropDatabase(string connectiocnString)
        {
            if (HasDatabase(connectiocnString))
            {
                // Pooled connections (HasDatabase's own included) stay attached; the file must
                // have none to be dropped.
                FbConnection.ClearAllPools();
                FbConnection.DropDatabase(getBuilder(connectiocnString).ToString());
            }
        }

        public void CreateDatabase(string connectionString, bool overwrite)
        {
            FbConnectionStringBuilder builder = getBuilder(connectionString);
            string dir = System.IO.Path.GetDirectoryName(builder.Database);
            if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir))
                Directory.CreateDirectory(dir);
            if (!overwrite && HasDatabase(connectionString))
                return;
            // A file being overwritten must have no pooled connection still attached to it.
            if (overwrite)
                FbConnection.ClearAllPools();
            FbConnection.CreateDatabase(builder.ToString(), 4096, true, overwrite);
        }

        /// <summary>
        /// Copies a database file to the file the connection string names; false when there is no
        /// such source file.
        /// </summary>
        public bool CopyDatabase(string sourceFile, string connectionString)
        {
            if (!File.Exists(sourceFile))
                return false;
            FbConnectionStringBuilder builder = getBuilder(connectionString);
            if (string.IsNullOrEmpty(builder.Database))
                return false;
            FbConnection.ClearAllPools();
            string dir = System.IO.Path.GetDirectoryName(builder.Database);
            if (!string.IsNullOrEmpty(dir) && !Directory.Exists(dir))
                Directory.CreateDirectory(dir);
            File.Copy(sourceFile, builder.Database, true);
            return true;
        }

        public string GetDatabaseVersion(string connectionString)
        {
            using (FbConnection connection = new FbConnection(getBuilder(connectionString).ToString()))
            {
                connection.Open();
                string version = connection.ServerVersion;
                connection.Close();
                return version;
            }
        }

        public List<string> GetTableNames(DbConnection connection)
        {
            // Like the SQL Server handler, the connection is opened here and closed again.
            connection.Open();
            List<string> items = new List<string>();
            System.Data.DataTable tables = connection.GetSchema("Tables", new string[] { null, null, null, "TABLE" });
            foreach (System.Data.DataRow row in tables.Rows)
            {
                items.Add(row["TABLE_NAME"].ToString().Trim());
            }
            connection.Close();
            return items;
        }

        public DbConnection GetConnection(string connectionString)
        {
            // Returned unopened; the caller owns and disposes it.
            return new FbConnection(getBuilder(connectionString).ToString());
        }

        public DbCommand GetCommand()
        {
            return new FbCommand();
        }

        public void AddWithValue(DbCommand command, string name, object value)
        {
            ((FbCommand)command).Parameters.AddWithValue(name, value ?? DBNull.Value);
        }

        public string GetFieldType(FieldTypes type)
        {
            switch (type)
            {
                case FieldTypes.Boolean:
                    return "BOOLEAN";
                case FieldTypes.GUID:
                    return "VARCHAR(36)";
                case FieldTypes.String10:
                    return "VARCHAR(10)";
                case FieldTypes.String20:
                    return "VARCHAR(20)";
                case FieldTypes.String50:
                    return "VARCHAR(50)";
                case FieldTypes.String255:
                    return "VARCHAR(255)";
                case FieldTypes.String500:
                    return "VARCHAR(500)";
                case FieldTypes.Date:
                    return "TIMESTAMP";
                case FieldTypes.Double:
                case FieldTypes.Float:
                    return "DOUBLE PRECISION";
                case FieldTypes.Integer:
                case FieldTypes.Long:
                    return "BIGINT";
                case FieldTypes.Text:
                    return "BLOB SUB_TYPE TEXT";
                default:
                    return "VARCHAR(255)";
            }
        }

        public string GetSQLDataString(object value, FieldTypes type)
        {
            switch (type)
            {
                case FieldTypes.Boolean:
                    return ((bool)value) ? "TRUE" : "FALSE";
                case FieldTypes.Double:
                    // A property may hand over its atom (a rack row's HeatRejectedByLiquid): its value is stored.
                    return Convert.ToDouble(value is IAtomComm ? ((IAtomComm)value).RawValue : value).ToString("R", CultureInfo.InvariantCulture);
                case FieldTypes.Integer:
                    return Convert.ToInt64(value).ToString(CultureInfo.InvariantCulture);
                default:
                    if (value == null) { return "''"; }
                    return "'" + value.ToString().Replace("'", "''") + "'";
            }
        }

        // The paging procedures of Install.SqlDataProvider list each field with these, the GUID
        // column last, so every entry ends with a separator.

        /// <summary>
        /// The output parameter of the paging procedure for a field.
        /// </summary>
        public string GetReturnFieldInfo(string fieldName, FieldTypes type)
        {
            return "\"{columnPrefix}" + fieldName + "\" " + GetFieldType(type) + ", ";
        }

        public string GetSelectFieldInfo(string fieldName)
        {
            return "{tableName}.\"{columnPrefix}" + fieldName + "\", ";
        }

        public string GetIntoFieldInfo(string fieldName)
        {
            return ":\"{columnPrefix}" + fieldName + "\", ";
        }

        public string GetSortInfo(string fieldName, bool isAscending)
        {
            return "\"{columnPrefix}" + fieldName + "\" " + (isAscending ? "ASC" : "DESC");
        }

        public bool IncludePrefixInExpression()
        {
            return true;
        }

        /// <summary>
        /// Quoted names keep their case in Firebird, so columns are found under the names they
        /// were created with.
        /// </summary>
        public string QuoteIdentifier(string name)
        {
            return "\"" + name.Replace("\"", "\"\"") + "\"";
        }
    }
}
