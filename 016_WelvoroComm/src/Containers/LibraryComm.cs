/*
 * Keeps a library of part documents on disk, each saved as comm.xml in a folder built from its
 * GUID, and mirrors their fields into database tables, one per catalog, named from TablePrefix
 * plus the catalog name with spaces turned into underscores. Queries turn expression objects into
 * SQL text and run it through the shared database provider. Inserts, deletes and updates change
 * the table rows, the part folders, the config.ini bookkeeping file and an in-memory cache keyed
 * by GUID together. BuildIndexIfMissing rebuilds the database from the part files, or copies a
 * prebuilt seed, when a hash of library files and application binaries no longer matches the
 * stored index state. Most members read LibraryPath or ConnectionString, which
 * RefreshConnectionString can set and save.
 */
using System;
using System.Collections.Generic;
using System.Linq;
using System.Text;
using System.Data;
using System.Data.Common;
using System.IO;

using Welvoro.Comm.Base;
using Welvoro.Comm.Context;
using Welvoro.Comm.Utils;
using Welvoro.Comm.Extensions;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Singletons;

namespace Welvoro.Comm.Containers
{
  /// <summary>
  /// Catalog definitions (ILibraryTableComm) are named children of this container, next to the
  /// Authenticator child added by the constructor, so this[catalog], Contains(catalog) and
  /// GetCommChildren&lt;ILibraryTableComm&gt; are how the code finds them.
  /// </summary>
  public class LibraryComm : DocumentComm, ILibraryComm
  {
    private String m_libraryPath;
    private String m_connectionString;
    private String m_tablePrefix;
    private String m_columnPrefix;
    /// <summary>
    /// Comma-joined list of earlier LibraryPath values; RefreshConnectionString appends to it each
    /// time it moves the library to a new folder.
    /// </summary>
    private String m_oldLibraryPaths;
    /// <summary>
    /// Helper used for counts, paged lists and table renames; the row-changing SQL in this class is
    /// built and run here instead.
    /// </summary>
    private SqlConnect m_sqlConnect;
    /// <summary>
    /// Maps a GUID to its loaded document. GetCommsFromGuids and SaveGuidsToDisk fill it and
    /// DeleteFromLibrary removes entries. VerifyDatabaseIsReadyForComm treats a cached GUID as
    /// already having a ready table.
    /// </summary>
    private Dictionary<String, IDocumentComm> m_libraryGuidCache;

    [StateProperty(FieldTypes.Text)]
    public String OldLibraryPaths
    {
      get
      {
        // Null is replaced by an empty string on read, so StringUtilities.SplitByComma in
        // RefreshConnectionString always gets a string.
        if (m_oldLibraryPaths == null) m_oldLibraryPaths = String.Empty;
        return m_oldLibraryPaths;
      }
      set { m_oldLibraryPaths = value; }
    }

    [StateProperty(FieldTypes.Text)]
    public String LibraryPath
    {
      get { return m_libraryPath; }
      set { m_libraryPath = value; }
    }

    [StateProperty(FieldTypes.Text)]
    public String ConnectionString
    {
      get { return m_connectionString; }
      set { m_connectionString = value; }
    }

    [StateProperty(FieldTypes.String50)]
    public String TablePrefix
    {
      get { return m_tablePrefix; }
      set { m_tablePrefix = value; }
    }

    [StateProperty(FieldTypes.String50)]
    public String ColumnPrefix
    {
      get { return m_columnPrefix; }
      set { m_columnPrefix = value; }
    }

    [StateProperty(FieldTypes.String50)]
    public override string TableName
    {
      get 
      {
        // A null or empty name falls back to "Default Catalog". getTableName uses this when no
        // catalog is given; with the default prefix, insertRowSql then targets
        // TABLE_DEFAULT_CATALOG (upper-cased, prefixed, space replaced).
        if (String.IsNullOrEmpty(base.TableName))
          return "Default Catalog";
        return base.TableName;
      }
      set 
      {
        base.TableName = value;
      }
    }

    [System.ComponentModel.Browsable(false)]
    public IAuthComm Authenticator
    {
      // Reads the child the constructor registered under "Authenticator"; the cast throws
      // InvalidCastException if that child is replaced by something that is not an IAuthComm.
      get { return (IAuthComm)this["Authenticator"]; }
    }

    public LibraryComm()
    {
      m_libraryGuidCache = new Dictionary<string, IDocumentComm>();
      // With these defaults a catalog "Big Valves" maps to table TABLE_BIG_VALVES in insertRowSql,
      // and columns are named by each field's ProperNameShort with nothing in front.
      m_tablePrefix = "TABLE_";
      m_columnPrefix = "";
      m_sqlConnect = new SqlConnect();
      Add("Authenticator", new AuthenticatorComm());
    }

    #region Setup

    [LaunchableMethod("Library Setup")]
    public virtual void RefreshConnectionString(ICommContext context)
    {
      // The environment variable wins only when it is set and names an existing directory;
      // otherwise the libraries live in a "Libraries" folder under the application's working
      // directory. This library's own folder is that root plus its Name.
      string envLibPath = Environment.GetEnvironmentVariable("WELVORO_COMM_LIBRARIES");
      string libPath = string.IsNullOrEmpty(envLibPath) || !Directory.Exists(envLibPath)
        ? System.IO.Path.Combine(context.CurrentApplication.GetWorkingDirectory(context), "Libraries")
        : envLibPath;
      String path = System.IO.Path.Combine(libPath, this.Name);
      string xmlpath = System.IO.Path.Combine(path, "library.xml");
      // When the computed folder has no library.xml but the stored LibraryPath exists on disk, the
      // stored location is kept, so a library already placed elsewhere is not moved to the default
      // root.
      if (!File.Exists(xmlpath))
      {
        if (Directory.Exists(LibraryPath))
        {
          path = LibraryPath;
          xmlpath = System.IO.Path.Combine(path, "library.xml");
        }
      }

      bool needToSave = false;

      // A changed folder pushes the previous LibraryPath onto OldLibraryPaths before replacing it,
      // and forces a save.
      if (LibraryPath != path)
      {
        List<string> paths = StringUtilities.SplitByComma(OldLibraryPaths);
        paths.Add(LibraryPath);
        OldLibraryPaths = StringUtilities.JoinByComma(paths);
        LibraryPath = path;
        needToSave = true;
      }

      // The provider recomputes the connection string for this library; it is stored and saved
      // only when it differs from the current one.
      string theDBPath = DatabaseManager.Instance.Provider.UpdateConnectionStringDBPath(this);
      if (theDBPath != ConnectionString)
      {
        ConnectionString = theDBPath;
        needToSave = true;
      }

      // library.xml is rewritten only when the folder or the connection string changed, and it
      // goes to the folder chosen above.
      if (needToSave)
      {
        CommFactory.SaveCommToDisk(xmlpath, this, context);
      }
    }

    #endregion Setup
    #region Comm Overrides

    public override Boolean CanAddObject(ICommBase itemComm)
    {
      return base.CanAddObject(itemComm);
    }



    #endregion Comm Overrides

    #region Get Library Information

    [LaunchableMethod("Library")]
    public virtual string GetLibraryContainer(ICommContext context)
    {
      // LibraryPath is passed through TemplateComm.RunTemplate and the result is the root under
      // which part folders are built; InsertInLibrary treats an empty result as a library that
      // could not be loaded.
      return TemplateComm.RunTemplate(LibraryPath, context);
    }

    [LaunchableMethod("Library")]
    public virtual Int32 GetCommCount(String catalog, ICommContext context)
    {
      // Returns 0 without querying when the catalog has no definition or its table is not marked
      // HasCreatedTable; InsertInLibrary and BuildIndexIfMissing set that flag.
      if (GetTable(catalog, context) != null && GetTable(catalog, context).HasCreatedTable)
        return m_sqlConnect.GetCommCount(this, getTableName(catalog), context);
      return 0;
    }

    [LaunchableMethod("Library")]
    public virtual Int32 GetCommCountMatch(String catalog, List<string> properties, List<string> values, ICommContext context)
    {
      // The matching pairs become an AND of equality tests (see getWhereExpression), and the
      // expression's TableName picks the table to count in.
      IExpressionComm commExp = getWhereExpression(catalog, properties, values, context);

      return GetCommCountWhere(commExp, context);
    }

    [LaunchableMethod("Library")]
    public virtual Int32 GetCommCountWhere(IExpressionComm whereExp, ICommContext context)
    {
      // The table comes from the expression's TableName and the filter from its SqlText, so
      // whereExp must not be null.
      return m_sqlConnect.GetCommCountWhere(this, whereExp.SqlText, whereExp.TableName, context);
    }

    [LaunchableMethod("Library")]
    public virtual DataTable GetPagedCommList(Int32 startRow, Int32 maxRows, String sortField, bool isAscending, String catalog, List<String> fields, ICommContext context)
    {
      // getTableName maps an empty catalog to the default TableName before the helper builds the
      // paged query.
      return m_sqlConnect.GetPagedCommList(this, startRow, maxRows, sortField, isAscending, getTableName(catalog), fields, context);
    }

    [LaunchableMethod("Library")]
    public virtual DataTable GetPagedCommListMatch(String catalog, Int32 startRow, Int32 maxRows, String sortField, bool isAscending, List<String> propertiesMatch, List<String> valuesMatch, List<String> fields, ICommContext context)
    {
      IExpressionComm commExp = getWhereExpression(catalog, propertiesMatch, valuesMatch, context);

      return GetPagedCommListWhere(startRow, maxRows, sortField, isAscending, commExp, fields, context);
    }

    /// <summary>
    /// Builds an equality tree from up to three property/value pairs matched by position; pairs
    /// past the third are ignored. For properties [Type, Maker] and values [Valve, X], the root is
    /// an And whose left node holds Type = Valve and whose right node holds Maker = X. An empty
    /// list reaches the three-pair branch, where indexing throws ArgumentOutOfRangeException.
    /// </summary>
    protected virtual IExpressionComm getWhereExpression(string catalog, List<String> propertiesMatch, List<String> valuesMatch, ICommContext context)
    {
      ISQLExpressionComm rootExp = new SQLExpressionComm();
      rootExp.Name = "WhereExpression";
      // The catalog, normalised by StringUtilities.GetProperName, becomes the expression's table,
      // and the column prefix is carried on the root node.
      rootExp.TableName = StringUtilities.GetProperName(catalog);
      rootExp.Prefix = ColumnPrefix;

      ISQLExpressionComm leftNode = null;
      ISQLExpressionComm rightNode = null;

      // With a single pair the root itself becomes the comparison and no And node is created.
      if (propertiesMatch.Count == 1)
      {
        leftNode = rootExp;
      }
      else
      {
        rootExp.Operator = OperatorType.And;
        leftNode = (ISQLExpressionComm)rootExp["LeftExpression"];

        if (propertiesMatch.Count == 2)
        {
          rightNode = (ISQLExpressionComm)rootExp["RightExpression"];
        }
        else
        {
          // Three pairs nest as p0 AND (p1 AND p2): the root's right child becomes a second And
          // node, its left node takes pair 1 and its right node takes pair 2.
          ISQLExpressionComm rightChild = (ISQLExpressionComm)rootExp["RightExpression"];
          rightChild.Operator = OperatorType.And;
          rightNode = (ISQLExpressionComm)rightChild["LeftExpression"];

          ISQLExpressionComm outerNode = (ISQLExpressionComm)rightChild["RightExpression"];
          outerNode.Operator = OperatorType.Equals;
          outerNode.LeftId = StringUtilities.GetFinalProperShortName(propertiesMatch[2]);
          outerNode.RightId = valuesMatch[2];
        }

        rightNode.Operator = OperatorType.Equals;
        rightNode.LeftId = StringUtilities.GetFinalProperShortName(propertiesMatch[1]);
        rightNode.RightId = valuesMatch[1];
      }

      // The root (one pair) or its left child (more pairs) always holds the first pair, so this
      // runs for every shape of tree.
      leftNode.Operator = OperatorType.Equals;
      leftNode.LeftId = StringUtilities.GetFinalProperShortName(propertiesMatch[0]);
      leftNode.RightId = valuesMatch[0];
      
      return rootExp;
    }

    [LaunchableMethod("Library")]
    public virtual DataTable GetPagedCommListWhere(Int32 startRow, Int32 maxRows, String sortField, bool isAscending, IExpressionComm where, List<String> fields, ICommContext context)
    {
      IDatabaseConnect prov = DatabaseManager.Instance.Provider;
      string whereStr = string.Empty;
      // When the provider wants unprefixed columns, the prefix is cleared on the root and all its
      // children collected by GetCommChildren, the SQL is rendered, and ColumnPrefix is put back
      // on every node. The caller's expression therefore ends with ColumnPrefix on all nodes,
      // whatever prefixes it had before.
      if (!prov.IncludePrefixInExpression())
      {
        List<IExpressionComm> all = where.GetCommChildren<IExpressionComm>(true);
        where.Prefix = "";
        foreach (IExpressionComm exp in all) exp.Prefix = "";
        whereStr = where.SqlText;
        where.Prefix = ColumnPrefix;
        foreach (IExpressionComm exp in all) exp.Prefix = ColumnPrefix;
      }
      else
      {
        whereStr = where.SqlText;
      }
      // The table comes from the expression's TableName, while the WHERE text is the string
      // rendered above.
      return m_sqlConnect.GetPagedCommListWhere(this, startRow, maxRows, sortField, isAscending, whereStr, where.TableName, fields, context);
    }

    /// <summary>
    /// Reads row 0 of the table, so a table without rows throws IndexOutOfRangeException. Columns
    /// whose name is missing from the document's StateMap, or whose value compares unequal to the
    /// stored one, are collected. Only those entries are assigned to StateMap, the document is
    /// saved to disk, and the overload below updates the same columns in the database.
    /// </summary>
    [LaunchableMethod("Library Setup")]
    public virtual void SetCommFields(string catalog, string comm, DataTable table, ICommContext context)
    {
      IDocumentComm commObj = GetCommFromGuid(catalog, comm, context);

      // An unknown GUID makes the call do nothing: no save and no SQL.
      if (commObj == null)
        return;

      Dictionary<String, Object> oldStateMap = commObj.StateMap;
      Dictionary<String, Object> toAdd = new Dictionary<String, Object>();
      List<String> fields = new List<String>();
      for (Int32 i = 0; i < table.Columns.Count; i++)
      {
        String colName = table.Columns[i].ColumnName;
        Object colValue = table.Rows[0][i];

        if (!oldStateMap.ContainsKey(colName) || oldStateMap[colName] != colValue)
        {
          toAdd[colName] = colValue;
          fields.Add(colName);
        }
      }

      commObj.StateMap = toAdd;

      List<IDocumentComm> guids = new List<IDocumentComm>();
      guids.Add(commObj);
      this.SaveGuidsToDisk(catalog, guids, context);

      SetCommFields(catalog, commObj, fields, context); 
    }

    [LaunchableMethod("Library Setup2")]
    public void SetCommFields(string catalog, IDocumentComm commObj, List<string> fields, ICommContext context)
    {
      if (commObj == null)
        return;

      Dictionary<String, Object> oldStateMap = new Dictionary<String, Object>();
      List<FieldInfoPacket> comps = commObj.GetValidDBFields(context);
      string fieldsStr = String.Empty;
      var first = true;
      foreach (FieldInfoPacket fieldInfo in comps)
      {
        if (fields.Contains(fieldInfo.FieldName))
        {
          oldStateMap.Add(fieldInfo.FieldName, fieldInfo.Value);
          if (!first)
          {
            fieldsStr += ", ";
          } else {
            first = false;
          }
          // Example with ColumnPrefix empty and a Name field of O'Ring: the clause becomes
          // QuoteIdentifier("Name") = 'O''Ring', because single quotes inside the value are
          // doubled.
          fieldsStr +=
            DatabaseManager.Instance.Provider.QuoteIdentifier(ColumnPrefix + fieldInfo.ProperNameShort) +
            " = '" + fieldInfo.Value.ToString().Replace("'", "''") + "'";
        }
      }

      // The catalog part is upper-cased before TablePrefix is put in front, then spaces become
      // underscores, the same naming insertRowSql and verifyDatabaseIsReadyForComm use.
      var tableNameUpper = getTableName(catalog).ToUpper();
      tableNameUpper = (TablePrefix + tableNameUpper).Replace(" ", "_");

      // The GUID column name is ColumnPrefix plus "GUID", and the GUID value has its quotes
      // doubled like the field values.
      var sqlStr = "UPDATE " + tableNameUpper + " SET " + fieldsStr + " WHERE " + ColumnPrefix + "GUID='" + commObj.GUID.Replace("'", "''") + "';";

      var dbProvider = DatabaseManager.Instance.Provider;
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        var cmd = dbProvider.GetCommand();
        cmd.Connection = dbConnection;
        cmd.CommandText = sqlStr;
        dbConnection.Open();
        DbDataReader dbReader = cmd.ExecuteReader();
        var outs = new List<String>();
        while (dbReader.Read())
        {
          outs.Add(String.Format("{0}", dbReader[0]));
        }
        dbReader.Close();
        dbConnection.Close();
      }
    }

    [LaunchableMethod("Library")]
    public virtual DataTable GetCommFields(string catalog, string comm, ICommContext context)
    {
      // Returns a one-row table: an auto-increment Int32 "id" primary key, then one column per
      // name from GetNamesAndValues, then one column per atom child typed by its RawValue's
      // runtime type. Returns null when the GUID does not load. A property and an atom with the
      // same name make DataColumnCollection throw DuplicateNameException.
      DataTable retTable = new DataTable("CommDetails");

      DataColumn idCol = new DataColumn();
      idCol.DataType = System.Type.GetType("System.Int32");
      idCol.ColumnName = "id";
      idCol.AutoIncrement = true;

      retTable.Columns.Add(idCol);
      retTable.PrimaryKey = new DataColumn[] { idCol };

      IDocumentComm commObj = GetCommFromGuid(catalog, comm, context);
      if (commObj != null)
      {
        List<CBPair<String, Object>> properties = commObj.GetNamesAndValues();
        foreach (CBPair<String, Object> nameValue in properties)
        {
          // DataColumnCollection.Add(string) creates string-typed columns, so property values are
          // stored in string columns, while atom columns keep their own types.
          retTable.Columns.Add(nameValue.First);
        }
        foreach (IAtomComm atomComm in commObj)
        {
          DataColumn column = new DataColumn();
          column.DataType = atomComm.RawValue.GetType();
          column.ColumnName = atomComm.Name;
          retTable.Columns.Add(column);
        }

        DataRow dataRow = retTable.NewRow();
        foreach (CBPair<String, Object> nameValue in properties)
        {
          dataRow[nameValue.First] = nameValue.Second;
        }
        foreach (IAtomComm atomComm in commObj)
        {
          dataRow[atomComm.Name] = atomComm.RawValue;
        }
        retTable.Rows.Add(dataRow);
        return retTable;
      }
      return null;
    }

    [LaunchableMethod("Library")]
    public virtual IDocumentComm GetCommFromGuid(string catalog, string guid, ICommContext context)
    {
      // Each requested GUID yields exactly one list entry, so with one GUID the result is that
      // entry. It can be null only if loading from disk returned null.
      List<String> guids = new List<String>();
      guids.Add(guid);
      List<IDocumentComm> fullComm = GetCommsFromGuids(catalog, guids, context);
      if (fullComm.Count == 1)
        return fullComm[0];
      return null;
    }

    [LaunchableMethod("Library")]
    public virtual List<string> GetAllGuidsInCatalog(String catalog, ICommContext context)
    {
      List<string> retGuids = new List<string>();

      // An expression with no conditions is passed, so the rows are limited only by the table set
      // here; see SearchInLibrary for how a SqlText of "1" is treated.
      SQLExpressionComm exp = new SQLExpressionComm();
      exp.TableName = getTableName(catalog);
      retGuids.AddRange(SearchInLibrary(exp, context));
      return retGuids;
    }

    [LaunchableMethod("Library")]
    public virtual List<IDocumentComm> GetCommsFromGuids(string catalog, List<string> guids, ICommContext context)
    {
      List<IDocumentComm> retComm = new List<IDocumentComm>();
      foreach (string guid in guids)
      {
        if (m_libraryGuidCache.ContainsKey(guid))
        {
          retComm.Add(m_libraryGuidCache[guid]);
        }
        else
        {
          String commFile =
            this.GetLibraryContainer(context) +
            System.IO.Path.DirectorySeparatorChar +
            GetGuidPath(guid) + System.IO.Path.DirectorySeparatorChar +
            "comm.xml";
          IDocumentComm loadedComm = (IDocumentComm)CommFactory.LoadCommFromDisk(commFile, context);
          m_libraryGuidCache.Add(guid, loadedComm);
          retComm.Add(loadedComm);
        }
      }
      return retComm;
    }

    [LaunchableMethod("Library Update")]
    public virtual List<IDocumentComm> SaveGuidsToDisk(String catalog, List<IDocumentComm> guids, ICommContext context)
    {
      List<IDocumentComm> savedGuids = new List<IDocumentComm>();
      foreach (IDocumentComm comm in guids)
      {
        String dir = GetLibraryContainer(context) + System.IO.Path.DirectorySeparatorChar + GetGuidPath(comm.GUID);
        CommFactory.SaveCommToDisk(dir + System.IO.Path.DirectorySeparatorChar + "comm.xml", comm, context);
        if (! m_libraryGuidCache.ContainsKey(comm.GUID))
        {
          m_libraryGuidCache.Add(comm.GUID, comm);
        }

        foreach (IAtomComm atomC in comm)
        {
          if (atomC is IFileComm)
            this.attachFile(catalog, (IFileComm)atomC, context);
        }

        savedGuids.Add(comm);
      }
      markIndexCurrent(context);
      return savedGuids;
    }

    [LaunchableMethod("Library")]
    public virtual List<string> SearchInLibrary(IExpressionComm exp, ICommContext context)
    {
      List<string> guids = new List<string>();

      // This sets the caller's expression Prefix to ColumnPrefix as a side effect; UpdateLibrary
      // relies on that before it reads its where text.
      exp.Prefix = ColumnPrefix;
      String wStr = exp.SqlText;
      // A SqlText of exactly "1" becomes "1=1" so the WHERE clause is a real comparison.
      if (wStr == "1")
        wStr = "1=1";
      // A null TableName on the expression falls back to the library's TableName. Example: prefix
      // TABLE_ and table "Big Valves" give SELECT GUID FROM TABLE_Big_Valves WHERE 1=1; this name
      // is not upper-cased.
      String tName = TablePrefix + (exp.TableName == null ? TableName : exp.TableName);
      tName = tName.Replace(" ", "_");
      String sqlStr = "SELECT " + ColumnPrefix + "GUID FROM " + tName + " WHERE " + wStr + ";";

      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        DbDataReader dbReader = null;
        try
        {
          var cmd = dbProvider.GetCommand();
          cmd.Connection = dbConnection;
          cmd.CommandText = sqlStr;
          dbConnection.Open();
          dbReader = cmd.ExecuteReader();
          while (dbReader.Read())
          {
            guids.Add(String.Format("{0}", dbReader[0]));
          }
        }
        catch (Exception ex)
        {
          // Query errors are logged to the message library instead of thrown, and the GUIDs read
          // so far, possibly none, are returned.
          context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
        }
        finally
        {
          if (dbReader != null) dbReader.Close();
          dbConnection.Close();
        }
      }

      return guids;
    }

    #endregion Get Library Information

    #region Library Modification

    [LaunchableMethod("Library Setup")]
    public virtual void AddTable(string catalog, string defaultType, ICommContext context)
    {
      ICommBase commBase = CommFactory.GetComm(defaultType);
      if (commBase is IDocumentComm)
      {
        createCatalog(catalog, (IDocumentComm)commBase, context);
      }
      else
        AddTable(catalog, context);
    }

    public virtual void AddTable(string catalog, ICommContext context)
    {
      // Existence is checked against the database table names with the prefix stripped, not
      // against the catalog definitions.
      if (! HasTable(catalog, context))
        createCatalog(catalog, context);
    }

    [LaunchableMethod("Library Update")]
    public virtual void InsertInLibrary(string filename, ICommContext context)
    {
      // The catalog is the part's own TableName, with the checks on and InsertOrFail as the
      // action.
      IDocumentComm part = (IDocumentComm)CommFactory.LoadCommFromDisk(filename, context);
      InsertInLibrary(part.TableName, part, false, InsertIntoLibraryAction.InsertOrFail, context);
    }

    [LaunchableMethod("Library Update")]
    public virtual void InsertInLibrary(string catalog, IDocumentComm comm, ICommContext context)
    {
      InsertInLibrary(catalog, comm, false, InsertIntoLibraryAction.InsertOrFail, context);
    }

    [LaunchableMethod("Library Update")]
    public virtual void InsertInLibrary(string catalog, IDocumentComm comm, Boolean assumeDBisOk, InsertIntoLibraryAction action, ICommContext context)
    {
      // Unless the caller vouches for the database, three checks run: a non-null part, a library
      // container that resolves to a non-empty path, and a table ready for the part's fields. Each
      // failure logs an error and returns without throwing.
      if (!assumeDBisOk)
      {
        if (comm == null)
        {
          context.CurrentApplication.GetMessageLibrary().AddError("Could not insert object into library.", this.ToString() + " - Catalog: " + catalog + " Object: IS NULL", context);
          return;
        }
        if (this.GetLibraryContainer(context).Length == 0)
        {
          context.CurrentApplication.GetMessageLibrary().AddError("Could not insert object into library.", this.ToString() + " - Catalog: " + catalog + " Object: " + comm.Name + ", could not load library", context);
          return;
        }
        if (!this.VerifyDatabaseIsReadyForComm(catalog, comm, context))
        {
          context.CurrentApplication.GetMessageLibrary().AddError("Could not insert object into library.", this.ToString() + " - Catalog: " + catalog + " Object: " + comm.Name, context);
          return;
        }
      }

      // ReplaceIfExists deletes the existing row first. The table creation code makes GUID the
      // primary key, so without this step a second insert of the same GUID would be a duplicate
      // key.
      if (action == InsertIntoLibraryAction.ReplaceIfExists)
      {
        this.DeleteGuidFromLibrary(catalog, comm.GUID, context);
      }

      // Steps run in this order: PreAdd hook, database row, comm.xml, file atoms, PostAdd hook,
      // ini log, HasCreatedTable flag, index state.
      ILibraryTableComm table = this[catalog] as ILibraryTableComm;

      comm.PreAddToLibraryCatalog(table, context);

      insertRow(catalog, comm, context);

      // Save the file to the appropriate place
      string path = GetLibraryContainer(context);
      String commPath = path + System.IO.Path.DirectorySeparatorChar + this.GetGuidPath(comm.GUID);
      if (! Directory.Exists(commPath))
      {
        Directory.CreateDirectory(commPath);
      }
      comm.Save(commPath + System.IO.Path.DirectorySeparatorChar + "comm.xml");

      // Attach the file atoms of the part to its folder
      foreach (IFileComm atomFile in comm.GetCommChildren<IFileComm>(false))
      {
        attachFile(catalog, atomFile, context);
      }

      comm.PostAddToLibraryCatalog(this[catalog] as ILibraryTableComm, context);

      // The "Members Of <catalog>" section maps each GUID to the part name plus the time and date
      // it was added.
      IniFile ini = getIniFile(context);
      string tableInfo = "Members Of " + catalog;
      if (!ini.ContainsKey(tableInfo))
      {
        ini.Add(tableInfo);
      }
      ini[tableInfo][comm.GUID] = " " + comm.Name + " - added on " + DateTime.Now.ToShortTimeString() + " " +
        DateTime.Now.ToShortDateString();
      ini.Save();

      // Setting the flag lets GetCommCount query this catalog's table instead of returning 0.
      table.HasCreatedTable = true;

      // Re-hashes the library after the new comm.xml was written, so the next BuildIndexIfMissing
      // does not rebuild for this insert.
      markIndexCurrent(context);
    }

    [LaunchableMethod("Library Delete")]
    public virtual List<String> DeleteGuidsFromLibrary(String catalog, List<String> guids, ICommContext context)
    {
      List<String> retStr = new List<string>();
      foreach (String g in guids)
      {
        string results = DeleteGuidFromLibrary(catalog, g, context);
        if (results == g)
          retStr.Add(results);
      }
      return retStr;
    }

    [LaunchableMethod("Library Delete")]
    public virtual String DeleteGuidFromLibrary(String catalog, String guid, ICommContext context)
    {
      // Builds a one-pair GUID = value expression, so the delete targets that single row of the
      // catalog's table.
      IExpressionComm commExp = getWhereExpression(catalog, StringUtilities.SplitByComma("GUID"), StringUtilities.SplitByComma(guid), context);

      m_sqlConnect.GetPagedCommListWhere(this, 0, 1, "GUID", true, commExp.SqlText, commExp.TableName, StringUtilities.SplitByComma("GUID"), context);
      DeleteFromLibrary(commExp, context);

      return guid;
    }

    [LaunchableMethod("Library Update")]
    public virtual List<String> DeleteFromLibrary(IExpressionComm exp, ICommContext context)
    {
      // The matching GUIDs are read before the DELETE, because afterwards they can no longer be
      // found. The ini entries, the cache entries and the removed-parts log below are all updated
      // from this list, and the list is returned.
      List<String> toDelete = SearchInLibrary(exp, context);
      
      exp.Prefix = ColumnPrefix;
      String wStr = exp.SqlText;
      
      // Table name is TablePrefix plus the expression's TableName with spaces replaced; it is not
      // upper-cased here.
      String tName = (TablePrefix + exp.TableName).Replace(" ", "_");
      String sqlStr = "DELETE FROM " + tName + " WHERE " + wStr + ";";

      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      using (DbCommand cmd = dbProvider.GetCommand())
      {
        cmd.Connection = dbConnection;
        cmd.CommandText = sqlStr;
        dbConnection.Open();
        cmd.ExecuteNonQuery();
        dbConnection.Close();
      }

      IniFile iniF = getIniFile(context);
      string catalogInfo = "Members In " + exp.TableName;
      string removedInfo = "Removed From " + exp.TableName;
      // The removal is logged by moving each GUID from "Members In <table>" into "Removed From
      // <table>", creating either section when it is missing.
      if (!iniF.ContainsKey(catalogInfo)) iniF.Add(catalogInfo);
      if (!iniF.ContainsKey(removedInfo)) iniF.Add(removedInfo);

      List<string> removedParts = new List<string>();

      foreach (string rem in toDelete)
      {
        string oldVal = "";
        if (iniF[catalogInfo].ContainsKey(rem))
        {
          oldVal = iniF[catalogInfo][rem];
          iniF[catalogInfo].Remove(rem);
        }
        // The old entry comes first and the date after it, for example " Valve - added on …;
        // removed on <long date>"; the old entry is empty when the GUID was not listed.
        iniF[removedInfo][rem] = string.Format("{1}; removed on {0}", System.DateTime.Now.ToLongDateString(), oldVal);

        m_libraryGuidCache.Remove(rem);
        // comm.xml stays on disk. Instead, its path relative to the library and its
        // LastWriteTimeUtc ticks are appended to the .removed file, the same pair
        // BuildIndexIfMissing passes to RemovedParts.Removed to skip the file when it rebuilds.
        var f = new FileInfo(System.IO.Path.Combine(GetFullGuidPath(exp.TableName, rem, context), "comm.xml"));
        if (f.Exists)
          removedParts.Add(RemovedParts.Line(underLibrary(f.FullName), f.LastWriteTimeUtc.Ticks));
      }
      iniF.Save();

      if (removedParts.Count > 0)
      {
        try
        {
          // An append failure is only logged, because the rows and ini entries are already gone by
          // this point.
          File.AppendAllLines(removedPartsPath, removedParts);
        }
        catch (Exception e)
        {
          context.CurrentApplication.GetMessageLibrary().AddException(e, context);
        }
      }

      markIndexCurrent(context);

      return toDelete;
    }

    [LaunchableMethod("Library Update")]
    public virtual List<String> UpdateLibrary(IExpressionComm setExp, IExpressionComm whereExp, ICommContext context)
    {
      List<String> guids = new List<String>();
      setExp.Prefix = ColumnPrefix;
      String setter = setExp.SqlText;
      // Unlike insertRowSql, the prefix is upper-cased here together with the table name.
      String tableName = (TablePrefix + setExp.TableName).ToUpper().Replace(" ", "_");
      String where = "";
      IExpressionComm searchExp = whereExp;
      if (searchExp == null)
      {
        SQLExpressionComm allExp = new SQLExpressionComm();
        allExp.TableName = setExp.TableName;
        searchExp = allExp;
      }
      // SearchInLibrary sets whereExp.Prefix to ColumnPrefix, so the where text read below already
      // carries the column prefix.
      guids.AddRange(SearchInLibrary(searchExp, context));
      if (whereExp != null)
      {
        String wStr = whereExp.SqlText;
        where = " WHERE " + (wStr == "1" ? "1=1" : wStr);
      }
      String sqlStr = "UPDATE " + tableName + " SET " + setter + where + ";";

      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        var cmd = dbProvider.GetCommand();
        cmd.Connection = dbConnection;
        cmd.CommandText = sqlStr;
        dbConnection.Open();
        cmd.ExecuteNonQuery();
        dbConnection.Close();
      }

      List<IDocumentComm> commObjs = GetCommsFromGuids(setExp.TableName, guids, context);
      foreach (IDocumentComm commObj in commObjs)
      {
        setExp.UpdateComm(commObj);

        String path = GetLibraryContainer(context);
        String commPath = path + System.IO.Path.DirectorySeparatorChar + commObj.GetGuidPath();
        if (!Directory.Exists(commPath))
        {
          Directory.CreateDirectory(commPath);
        }
        commObj.Scratch = commPath;
      }

      return guids;
    }

    #endregion Library Modification

    #region Create/Insert

    protected virtual void insertRow(String catalog, IDocumentComm comm, ICommContext context)
    {
      // Opens a dedicated connection for a single insert; the bulk build instead reuses one open
      // connection through insertRows.
      using (var conn = DatabaseManager.Instance.Provider.GetConnection(ConnectionString))
      {
        conn.Open();
        insertRow(catalog, comm, comm.GetValidDBFields(context), conn, context);
        conn.Close();
      }
    }

    protected virtual void insertRow(String catalog, IDocumentComm comm, List<FieldInfoPacket> validDBFields, DbConnection dbConnection, ICommContext context)
    {
      using (var cmd = DatabaseManager.Instance.Provider.GetCommand())
      {
        cmd.CommandText = insertRowSql(catalog, validDBFields);
        cmd.CommandType = CommandType.Text;
        cmd.Connection = dbConnection;
        cmd.ExecuteNonQuery();
      }
    }

    /// <summary>
    /// Fields with an empty ProperNameShort are skipped, so columns and values stay paired, and
    /// each value is formatted by the provider according to its field type. Example: catalog "big
    /// valves" with fields GUID and Name gives INSERT INTO TABLE_BIG_VALVES (GUID column, Name
    /// column) VALUES (formatted GUID, formatted Name);
    /// </summary>
    protected virtual string insertRowSql(String catalog, List<FieldInfoPacket> validDBFields)
    {
      StringBuilder columns = new StringBuilder();
      StringBuilder data = new StringBuilder();
      Boolean isFirst = true;
      foreach (FieldInfoPacket fieldInfo in validDBFields)
      {
        if (!String.IsNullOrEmpty(fieldInfo.ProperNameShort))
        {
          if (!isFirst)
          {
            columns.Append(", ");
            data.Append(", ");
          }
          columns.Append(DatabaseManager.Instance.Provider.QuoteIdentifier(ColumnPrefix + fieldInfo.ProperNameShort));
          data.Append(DatabaseManager.Instance.Provider.GetSQLDataString(fieldInfo.Value, fieldInfo.FieldType));
          isFirst = false;
        }
      }

      var tableNameUpper = getTableName(catalog).ToUpper();
      tableNameUpper = (TablePrefix + tableNameUpper).Replace(" ", "_");
      var sqlStr = "INSERT INTO " + tableNameUpper + " (" + columns + ") VALUES (" + data + ");";
      return sqlStr;
    }

    /// <summary>
    /// Rebuilds the database index from the part files unless it exists, is current and no earlier
    /// build crashed. A matching seed is copied when possible; otherwise the database is recreated,
    /// parts are inserted in batched transactions, and left-over catalogs are dropped while missing
    /// tables are created.
    /// </summary>
    public virtual void BuildIndexIfMissing(ICommContext context)
    {
      IDatabaseConnect provider = DatabaseManager.Instance.Provider;

      string failedMarker = System.IO.Path.Combine(LibraryPath, Name + ".index-building");
      bool previousBuildCrashed = File.Exists(failedMarker);

      // All three must hold to skip the build: the database exists, no in-progress marker is left
      // over from a crashed run, and the stored state hash matches the current files.
      if (provider.HasDatabase(ConnectionString) && !previousBuildCrashed && this.indexIsCurrent())
        return;

      // Mark the build as in progress; a crashed build leaves the marker and forces a rebuild.
      File.WriteAllText(failedMarker, string.Empty);

      // Any file whose name ends in comm.xml, compared without case, counts as a part file,
      // anywhere under LibraryPath.
      List<string> catalogFiles = new DirectoryInfo(this.LibraryPath)
        .EnumerateFiles("*.xml", SearchOption.AllDirectories)
        .Where(file => file.Name.ToLower().EndsWith("comm.xml"))
        .Select(file => file.FullName)
        .ToList();
      var removed = readRemovedParts(context);
      // Parts recorded as removed are dropped when their relative path and current write time
      // match an entry in the .removed file.
      catalogFiles.RemoveAll(file => removed.Removed(this.underLibrary(file), File.GetLastWriteTimeUtc(file).Ticks));

      // Built from the config.ini sections and their keys plus the current catalog names; it
      // decides which catalog each part goes to and which catalogs are left over.
      CatalogFiling filing = this.catalogFiling(context);

      // Copy the prebuilt database when its inputs match.
      if (this.copyIndexSeed(catalogFiles, provider, context))
      {
        // After a seed copy no part types are collected, so only the filters of created tables
        // count as known types when deciding what is left over.
        this.removeLeftOverCatalogs(filing, new HashSet<string>(), context);
        this.createEmptyCatalogTables(context);
        this.markIndexCurrent(context);
        File.Delete(failedMarker);
        Publish(context);
        return;
      }

      provider.CreateDatabase(this.ConnectionString, true);

      Dictionary<String, HashSet<String>> tableColumns = new Dictionary<String, HashSet<String>>();
      Boolean needsPublish = false;

      // Collects the parts' TableName values without regard to case; removeLeftOverCatalogs later
      // receives them as the known part types.
      HashSet<String> createdTables = new HashSet<String>(StringComparer.OrdinalIgnoreCase);
      DbConnection dbConnection = provider.GetConnection(this.ConnectionString);
      try
      {
        dbConnection.Open();
        int done = 0;
        var inserts = new List<String>();
        var unlisted = new List<IDocumentComm>();
        // Walk the part files once, preparing bulk inserts.
        foreach (String file in catalogFiles)
        {
          // done is incremented after the test, so the status shows at files 1, 26, 51 and so on,
          // for example "Preparing library: 26 of 300".
          if (done++ % 25 == 0)
            context.CurrentApplication?.NotifyApplicationStatus(string.Format("Preparing library: {0} of {1}", done, catalogFiles.Count), context);
          IDocumentComm part;
          try
          {
            part = (IDocumentComm)CommFactory.LoadCommFromDisk(file, context);
          }
          catch (Exception loadException)
          {
            // A part that fails to load is logged and skipped, so one bad file does not stop the
            // build.
            context.CurrentApplication.GetMessageLibrary().AddException(loadException, context);
            continue;
          }
          if (part == null)
            continue;
          createdTables.Add(part.TableName);
          // Parts that config.ini already lists go to their recorded catalog right away; the
          // others are held back and filed after all listed parts, into the catalog
          // filing.Unlisted picks for their TableName.
          String catalog = filing.Listed(part.GUID, part.TableName);
          if (catalog == null)
          {
            unlisted.Add(part);
            continue;
          }
          prepareIndexedPart(part, catalog, tableColumns, inserts, dbConnection, context, ref needsPublish);
        }
        foreach (var part in unlisted)
          prepareIndexedPart(part, filing.Unlisted(part.TableName), tableColumns, inserts, dbConnection, context, ref needsPublish);
        // Flushes the last batch of fewer than 200 inserts that prepareIndexedPart did not flush.
        insertRows(inserts, dbConnection, context);
        dbConnection.Close();
      }
      finally
      {
        // The connection is not in a using block, so it is disposed here; this also covers an
        // exception from a batch flush.
        if (dbConnection != null)
          ((IDisposable)dbConnection).Dispose();
      }

      // Only catalogs that actually got parts are flagged, and only if a definition by that name
      // exists.
      foreach (var cat in filing.Filed)
      {
        if (this.Contains(cat))
          ((ILibraryTableComm)this[cat]).HasCreatedTable = true;
      }

      // Drop catalogs left over from an older index, then create tables for catalogs that have none.
      needsPublish |= removeLeftOverCatalogs(filing, createdTables, context);
      needsPublish |= createEmptyCatalogTables(context);
      // The state is recorded and the marker deleted only after every earlier step succeeded; an
      // exception before this leaves the marker, so the next call rebuilds.
      this.markIndexCurrent(context);
      File.Delete(failedMarker);

      if (needsPublish)
        this.Publish(context);
    }

    // Creates the database table of every catalog definition that has none yet.
    private bool createEmptyCatalogTables(ICommContext context)
    {
      // Table names are compared as TablePrefix plus the definition name with spaces replaced,
      // without case. A definition whose table is missing gets one from a blank document through
      // createCatalog. That call overwrites DisplayFields and FilterFields, so their earlier
      // values are saved and put back. Failures are logged per table, and the result tells whether
      // any table was created.
      IDatabaseConnect provider = DatabaseManager.Instance.Provider;
      HashSet<string> existing;
      using (DbConnection conn = provider.GetConnection(ConnectionString))
        existing = new HashSet<string>(provider.GetTableNames(conn), StringComparer.OrdinalIgnoreCase);
      bool created = false;
      foreach (var table in this.GetCommChildren<ILibraryTableComm>(false).ToList())
      {
        string tableName = (this.TablePrefix + table.Name).Replace(" ", "_");
        if (!existing.Contains(tableName))
        {
          string displayFields = table.DisplayFields;
          string filterFields = table.FilterFields;
          try
          {
            this.createCatalog(table.Name, context);
            created = true;
          }
          catch (Exception ex)
          {
            context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
          }
          if (!string.IsNullOrEmpty(displayFields))
            table.DisplayFields = displayFields;
          if (!string.IsNullOrEmpty(filterFields))
            table.FilterFields = filterFields;
        }
      }
      return created;
    }

    private CatalogFiling catalogFiling(ICommContext context)
    {
      // Each config.ini section name is paired with its keys (for member sections these are
      // GUIDs), along with the names of the current catalog definitions.
      IniFile ini = new IniFile(System.IO.Path.Combine(LibraryPath, "config.ini"));
      ini.Load();
      return new CatalogFiling(
        ini.Select(s => new KeyValuePair<string, IEnumerable<string>>(s.Key, s.Value.Keys)),
        this.GetCommChildren<ILibraryTableComm>(false).Select(table => table.Name));
    }

    // Removes the catalog definitions the filing marks as left over; the filter
    // categories of created tables count as known part types.
    private bool removeLeftOverCatalogs(CatalogFiling filing, HashSet<String> partTypes, ICommContext context)
    {
      var all = this.GetCommChildren<ILibraryTableComm>(false).ToList();
      var types = new HashSet<String>(partTypes, StringComparer.OrdinalIgnoreCase);
      // Catalogs with a created table add the names of the top-level children of their filter tree
      // to the known part types.
      foreach (var defTable in all.Where(t => t.HasCreatedTable && t.Filter != null))
        types.UnionWith(defTable.Filter.Cast<ICommBase>().Select(type => type.Name));
      bool removed = false;
      // filing.IsLeftOver decides each definition from its name, its created-table flag and the
      // known types; matches are detached from this container.
      foreach (var leftover in all.Where(t => filing.IsLeftOver(t.Name, t.HasCreatedTable, types)))
      {
        leftover.RemoveFromParent();
        removed = true;
      }
      return removed;
    }

    private string indexStatePath
    {
      // File holding the hash from indexState; it sits next to the library as <Name>.index-state.
      get { return System.IO.Path.Combine(LibraryPath, Name + ".index-state"); }
    }

    private string removedPartsPath
    {
      // Append-only list of removed part files, one RemovedParts.Line per comm.xml that
      // DeleteFromLibrary removed.
      get { return System.IO.Path.Combine(LibraryPath, Name + ".removed"); }
    }

    private string underLibrary(string file)
    {
      // Trailing separators are trimmed so that "C:\Lib\" and "C:\Lib" behave alike:
      // C:\Lib\a\b\comm.xml gives a\b\comm.xml. The prefix match ignores case, and a file outside
      // the library keeps its full path.
      var root = System.IO.Path.GetFullPath(LibraryPath).TrimEnd('\\', '/');
      var full = System.IO.Path.GetFullPath(file);
      return full.StartsWith(root + System.IO.Path.DirectorySeparatorChar, StringComparison.OrdinalIgnoreCase) ? full.Substring(root.Length + 1) : full;
    }

    private RemovedParts readRemovedParts(ICommContext context)
    {
      try
      {
        // A missing file means nothing is removed. A read error is logged and also yields an empty
        // list, so no part is skipped.
        return new RemovedParts(File.Exists(removedPartsPath) ? File.ReadAllLines(removedPartsPath) : new string[0]);
      }
      catch (Exception ex)
      {
        context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
        return new RemovedParts(new string[0]);
      }
    }

    private bool indexIsCurrent()
    {
      try
      {
        // Any read error counts as out of date, which makes BuildIndexIfMissing rebuild rather
        // than trust a partial state.
        return File.Exists(indexStatePath) && File.ReadAllText(indexStatePath) == indexState();
      }
      catch (Exception)
      {
        return false;
      }
    }

    private void markIndexCurrent(ICommContext context)
    {
      try
      {
        // A failed write is only logged; the next BuildIndexIfMissing then sees a stale state and
        // rebuilds.
        File.WriteAllText(indexStatePath, indexState());
      }
      catch (Exception ex)
      {
        context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
      }
    }

    /// <summary>
    /// Hashes one line per input: "lib/" plus the lower-cased relative path of each comm.xml, or
    /// "app/" plus the name of each binary, then length and UTC write ticks, separated by NUL
    /// characters. The lines are sorted ordinally, so enumeration order does not matter, joined by
    /// newlines and hashed with SHA-256 into 64 lower-case hex characters. Adding, removing,
    /// resizing or touching any input changes the result.
    /// </summary>
    private string indexState()
    {
      DirectoryInfo library = new DirectoryInfo(this.LibraryPath);
      // The library part files and the application binaries decide whether the index is current.
      DirectoryInfo root = new DirectoryInfo(AppDomain.CurrentDomain.BaseDirectory);
      var commFiles = library.EnumerateFiles("*.xml", SearchOption.AllDirectories)
        .Where(f => f.Name.ToLower().EndsWith("comm.xml"))
        .Select(f => "lib/" + f.FullName.Substring(library.FullName.Length).TrimStart('\\', '/').Replace('\\', '/').ToLowerInvariant() + "\0" + f.Length + "\0" + f.LastWriteTimeUtc.Ticks);
      // Application inputs are the DLLs in the base directory plus executables matching the given
      // name pattern, taken by name only, not by path.
      var appFiles = root.EnumerateFiles("*.dll").Concat(root.EnumerateFiles("CoolSim*.exe"))
        .Select(f => "app/" + f.Name.ToLowerInvariant() + "\0" + f.Length + "\0" + f.LastWriteTimeUtc.Ticks);
      using (System.Security.Cryptography.SHA256 sha = new System.Security.Cryptography.SHA256CryptoServiceProvider())
      {
        byte[] bytes = Encoding.UTF8.GetBytes(string.Join("\n", commFiles.Concat(appFiles).OrderBy(e => e, StringComparer.Ordinal)));
        return BitConverter.ToString(sha.ComputeHash(bytes)).Replace("-", string.Empty).ToLowerInvariant();
      }
    }

    /// <summary>
    /// Looks for a prebuilt seed under BaseDirectory/LibraryIndex/&lt;Name&gt;: a .digest file, a
    /// .tables folder of catalog definitions and a .fdb database. It returns false when the digest
    /// is missing or differs, the copy fails, or anything throws (logged), and BuildIndexIfMissing
    /// then builds normally.
    /// </summary>
    protected virtual bool copyIndexSeed(List<String> files, IDatabaseConnect provider, ICommContext context)
    {
      string root = System.IO.Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "LibraryIndex", Name);
      if (!File.Exists(root + ".digest"))
        return false;
      try
      {
        context.CurrentApplication?.NotifyApplicationStatus("Preparing library", context);
        // The digest covers only the part files that remain after removed parts are filtered out,
        // plus the application binaries.
        if (File.ReadAllText(root + ".digest").Trim() != indexSeedDigest(this.LibraryPath, files))
          return false;
        // Load all table definitions before copying the database, so a malformed
        // one makes this library rebuild instead.
        List<ICommBase> tables = new List<ICommBase>();
        foreach (string file in (Directory.Exists(root + ".tables") ? Directory.GetFiles(root + ".tables", "*.xml") : new string[0]).OrderBy(f => f, StringComparer.Ordinal))
          tables.Add(CommFactory.LoadCommFromDisk(file, context) ?? throw new InvalidDataException("Cannot read " + file));
        if (!provider.CopyDatabase(root + ".fdb", this.ConnectionString))
          return false;
        // Seed definitions are added only under names that are not already children, so existing
        // catalog definitions are kept.
        foreach (var table in tables)
          if (!this.Contains(table.Name))
            this.Add(table);
        return true;
      }
      catch (Exception ex)
      {
        context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
        return false;
      }
    }

    /// <summary>
    /// Unlike indexState, this hashes file contents rather than write times. For each input in
    /// ordinal key order, a "key\0length\0" marker goes into the hash, then the file bytes. The
    /// empty TransformFinalBlock closes the hash before sha.Hash is read. The relative key is cut
    /// at libraryPath's length, so the files must start with that path.
    /// </summary>
    private static string indexSeedDigest(string libraryPath, List<string> files)
    {
      string exeDir = AppDomain.CurrentDomain.BaseDirectory;
      var inputs = files.Select(f => new KeyValuePair<string, string>("lib/" + f.Substring(libraryPath.Length).TrimStart('\\', '/').Replace('\\', '/').ToLowerInvariant(), f))
        .Concat(Directory.GetFiles(exeDir, "*.dll").Concat(Directory.GetFiles(exeDir, "CoolSim*.exe")).Select(f => new KeyValuePair<string, string>("app/" + System.IO.Path.GetFileName(f).ToLowerInvariant(), f)));
      // A single 1 MiB buffer is reused for every file; only the first read bytes of each chunk
      // are hashed.
      byte[] buffer = new byte[1024 * 1024];
      using (System.Security.Cryptography.SHA256 sha = new System.Security.Cryptography.SHA256CryptoServiceProvider())
      {
        foreach (var input in inputs.OrderBy(e => e.Key, StringComparer.Ordinal))
        using (FileStream stream = File.OpenRead(input.Value))
        {
          byte[] marker = Encoding.UTF8.GetBytes(input.Key + "\0" + stream.Length + "\0");
          sha.TransformBlock(marker, 0, marker.Length, null, 0);
          int read;
          while ((read = stream.Read(buffer, 0, buffer.Length)) > 0)
            sha.TransformBlock(buffer, 0, read, null, 0);
        }
        sha.TransformFinalBlock(buffer, 0, 0);
        return BitConverter.ToString(sha.Hash).Replace("-", string.Empty).ToLowerInvariant();
      }
    }

    /// <summary>
    /// Makes sure the catalog table has the part's columns, using tableColumns to skip repeated
    /// schema queries, then queues the part's INSERT. needsPublish turns true whenever a part is
    /// prepared, since catalog definitions may have changed. Errors are logged and the part is
    /// skipped.
    /// </summary>
    private void prepareIndexedPart(IDocumentComm part, String catalog, Dictionary<String, HashSet<String>> tableColumns, List<String> inserts, DbConnection dbConnection, ICommContext context, ref Boolean needsPublish)
    {
      try
      {
        var validFields = part.GetValidDBFields(context);
        this.verifyDatabaseIsReadyForComm(catalog, part, validFields, dbConnection, tableColumns, context);
        needsPublish = true;
        inserts.Add(this.insertRowSql(catalog, validFields));
      }
      catch (Exception ex)
      {
        context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
      }
      // Each call adds at most one statement and a flush clears the list, so the batch size never
      // exceeds 200.
      if (inserts.Count == 200)
        insertRows(inserts, dbConnection, context);
    }

    private void insertRows(List<String> inserts, DbConnection dbConnection, ICommContext context)
    {
      if (inserts.Count == 0)
        return;
      // Each batch runs in one transaction. A failing statement is logged and the loop goes on,
      // and Commit is then called for the batch.
      using (var transaction = dbConnection.BeginTransaction())
      {
        foreach (String sql in inserts)
        {
          try
          {
            using (var cmd = DatabaseManager.Instance.Provider.GetCommand())
            {
              cmd.CommandText = sql;
              cmd.CommandType = CommandType.Text;
              cmd.Connection = dbConnection;
              cmd.Transaction = transaction;
              cmd.ExecuteNonQuery();
            }
          }
          catch (Exception ex)
          {
            context.CurrentApplication.GetMessageLibrary().AddException(ex, context);
          }
        }
        transaction.Commit();
      }
      inserts.Clear();
    }

    [LaunchableMethod("Library")]
    public virtual void RebuildLibrary(bool reloadCommData, ICommContext context)
    {
      //Delete all the tables
      foreach (String tableName in GetTableNamesList(context))
      {
        // Rows are deleted but the tables stay. Catalog definitions are detached only when
        // reloadCommData is true, since keepComm is its negation.
        removeCatalog(tableName, !reloadCommData, context);
      }
      
      //Walk the library dir and insert all the files
      string path = LibraryPath;
      foreach (String file in Directory.EnumerateFiles(path,"*.xml",SearchOption.AllDirectories).Where(f => f.ToLower().EndsWith("comm.xml")))
      {
        // Each part goes back into the catalog named by its own TableName, with the full checks of
        // InsertInLibrary.
        InsertInLibrary(file, context);
      }
    }

    #region Configuration Information

    protected virtual IniFile getIniFile(ICommContext context)
    {
      // Creates LibraryPath if needed and adds any missing standard section. When the "Notice"
      // section was new, resetIniFile also writes the configuration block with table names read
      // from the database. When only other sections were added, the file is saved first and then
      // refreshed without table info.
      if (!Directory.Exists(LibraryPath))
      {
        Directory.CreateDirectory(LibraryPath);
      }
      IniFile libIni = new IniFile(System.IO.Path.Combine(LibraryPath, "config.ini"));
      libIni.Load();
      bool needsNew = false;
      bool needToSave = false;
      if (!libIni.ContainsKey("Notice"))
      {
        libIni.Add("Notice");
        needsNew = true;
        needToSave = true;
        libIni["Notice"]["Autogenerated"] = "This file is autogenerated and used to speed up access to data.";
        libIni["Notice"]["Initially Created On"] = System.DateTime.Now.ToShortTimeString() + "  " + System.DateTime.Now.ToShortDateString();
        // Needs context.CurrentApplication, which the other ini defaults do not use.
        libIni["Notice"]["Initially Created By"] = context.CurrentApplication.Name;
      }
      if (!libIni.ContainsKey("General"))
      {
        libIni.Add("General");
        libIni["General"]["AutomaticUpdate"] = "True"; //default to true
        needsNew = true;
      }
      if (!libIni.ContainsKey("Configuration"))
      {
        libIni.Add("Configuration");
        needsNew = true;
      }
      if (!libIni.ContainsKey("Item Counts"))
      {
        libIni.Add("Item Counts");
        needsNew = true;
      }
      if (!libIni.ContainsKey("Recent Updates"))
      {
        libIni.Add("Recent Updates");
        needsNew = true;
      }

      if (needsNew)
      {
        if (!needToSave)
          libIni.Save();
        resetIniFile(libIni, needToSave, context);
      }
      return libIni;
    }

    protected virtual void resetIniFile(IniFile ini, bool rebuildTableInfo, ICommContext context)
    {
      // Name, version and LastUpdated are written on every call. The connection string, prefixes
      // and table list, which need a database query, are written only when rebuildTableInfo is
      // set.
      ini["Notice"]["LibraryName"] = this.Name;
      ini["Notice"]["LibraryVersion"] = this.Version.ToString();

      ini["General"]["LastUpdated"] = DateTime.Now.ToLongDateString();

      if (rebuildTableInfo)
      {
        ini["Configuration"]["ConnectionString"] = this.ConnectionString;
        ini["Configuration"]["TablePrefix"] = this.TablePrefix;
        ini["Configuration"]["ColumnPrefix"] = this.ColumnPrefix;
        List<String> tableNames = GetTableNamesList(context);
        ini["Configuration"]["Number Of Tables"] = tableNames.Count.ToString();
        ini["Configuration"]["Table Names"] = StringUtilities.JoinByComma(tableNames);
      }

      ini.Save();
    }

    #endregion Configuration Information

    [LaunchableMethod("Library Update")]
    public virtual void Publish(ICommContext context)
    {
      string path = LibraryPath;
      // Writes library.xml to LibraryPath, creating the folder if needed, then refreshes the ini
      // header without the table information.
      string xmlpath = path + System.IO.Path.DirectorySeparatorChar + "library.xml";
      if (!Directory.Exists(LibraryPath))
      {
        Directory.CreateDirectory(LibraryPath);
      }
      CommFactory.SaveCommToDisk(xmlpath, this, context);

      IniFile ini = getIniFile(context);
      resetIniFile(ini, false, context);
    }

    #endregion Create/Insert

    #region Table/Library Structure Information

    [LaunchableMethod("Library")]
    public virtual Boolean HasTable(string tableName, ICommContext context)
    {
      // Compared against the database table names with TablePrefix stripped; List.Contains here is
      // case-sensitive.
      List<String> tables = GetTableNamesList(context);
      return tables.Contains(tableName);
    }

    public virtual List<string> GetTableNamesList(ICommContext context)
    {
      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      List<String> tableNames = new List<String>();
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        tableNames = dbProvider.GetTableNames(dbConnection);
      }
      List<String> retStr = new List<string>();
      foreach (String tableName in tableNames)
      {
        // The prefix is removed only when the name starts with it, for example TABLE_VALVES
        // becomes VALVES; other table names are returned unchanged.
        retStr.Add(tableName.StartsWith(TablePrefix) ? tableName.Substring(TablePrefix.Length) : tableName);
      }
      return retStr;
    }

    [LaunchableMethod("Library")]
    public virtual String GetTableNames(ICommContext context)
    {
      return StringUtilities.JoinByComma(GetTableNamesList(context));
    }

    public virtual ILibraryTableComm GetTable(string name, ICommContext context)
    {
      // An exact child name wins; otherwise the first definition whose Name matches without case
      // is returned, or null if none does.
      if (Contains(name)) return this[name] as ILibraryTableComm;
      foreach (ILibraryTableComm tComm in GetCommChildren<ILibraryTableComm>(false))
      {
        if (tComm.Name.ToLower() == name.ToLower())
          return tComm;
      }
      return null;
    }

    public virtual ILibraryTableComm GetTableByTableName(string name, ICommContext context)
    {
      // Same lookup as GetTable, but the second pass compares each definition's TableName instead
      // of its Name.
      if (Contains(name))
        return this[name] as ILibraryTableComm;
      foreach (ILibraryTableComm tComm in GetCommChildren<ILibraryTableComm>(false))
      {
        if (tComm.TableName.ToLower() == name.ToLower())
          return tComm;
      }
      return null;
    }

    #endregion Table/Library Structure Information

    #region Create/Insert

    [LaunchableMethod("Library Setup")]
    public virtual Boolean VerifyDatabaseIsReadyForComm(string catalog, IDocumentComm comm, ICommContext context)
    {
      // A GUID already in the cache is taken as ready: no schema check, no table change and no
      // publish.
      if (m_libraryGuidCache.ContainsKey(comm.GUID)) return true;

      using (var conn = DatabaseManager.Instance.Provider.GetConnection(ConnectionString))
      {
        conn.Open();
        verifyDatabaseIsReadyForComm(catalog, comm, comm.GetValidDBFields(context), conn, null, context);
        conn.Close();
      }
      // Saves library.xml and the ini header, because the check may have added or changed catalog
      // definitions.
      Publish(context);
      return true;
    }

    /// <summary>
    /// Creates the catalog table when it is missing, or adds the missing columns when it exists,
    /// and updates the catalog definition's columns, display, where and filter fields and filter
    /// tree. tableColumns caches column sets per table name during bulk builds; null turns the
    /// caching off and queries the schema on every call.
    /// </summary>
    protected virtual void verifyDatabaseIsReadyForComm(String catalog, IDocumentComm comm, List<FieldInfoPacket> validDBFields, DbConnection dbConnection, Dictionary<String, HashSet<String>> tableColumns, ICommContext context)
    {
      var dbProvider = DatabaseManager.Instance.Provider;

      String catTableName = this.getTableName(catalog);

      var tableNameUpper = catTableName.ToUpper();
      String tableName = (TablePrefix + tableNameUpper).Replace(" ", "_");
      HashSet<String> columnNames = null;
      if (tableColumns == null || !tableColumns.TryGetValue(tableName, out columnNames))
      {
        // connection open
        foreach (DataRow row in dbConnection.GetSchema("Tables").Rows)
        {
          // A table counts as existing only on an exact name match with a type ending in "TABLE";
          // its column names are upper-cased into a set that ignores case.
          if (((string)row["TABLE_NAME"]) == tableName && ((string)row["TABLE_TYPE"]).EndsWith("TABLE"))
          {
            columnNames = new HashSet<string>(StringComparer.OrdinalIgnoreCase);
            // The third restriction is the table name, which limits the Columns schema query to
            // this table.
            var restrictions = new string[] { null, null, tableName, null };
            foreach (DataRow colRow in dbConnection.GetSchema("Columns", restrictions).Rows)
            {
              columnNames.Add(((string)colRow["COLUMN_NAME"]).ToUpper());
            }
            if (tableColumns != null)
              tableColumns[tableName] = columnNames;
            break;
          }
        }
      }

      // A null column set means no table was found, so it is created below; otherwise only the
      // missing columns are added.
      bool catalogDefExists = columnNames != null;

      ILibraryTableComm catalogDef = null;
      if (!catalogDefExists)
      {
        String sqlStr = String.Empty;

        // The definition is, in this order, the one for an existing table, a new child named after
        // the catalog, or the existing child with that name.
        if (HasTable(catalog, context))
          catalogDef = GetTable(catalog, context);
        else if (!Contains(catalog))
        {
          catalogDef = new LibraryTableComm();
          catalogDef.Name = catTableName;
          this.Add(catalogDef);
        }
        else
          catalogDef = this[catalog] as ILibraryTableComm;
        
        List<String> fieldNames = new List<String>();
        foreach (FieldInfoPacket fieldInfo in validDBFields)        
        {
          if (!String.IsNullOrEmpty(fieldInfo.ProperNameShort))
          {
            sqlStr +=
              dbProvider.QuoteIdentifier(ColumnPrefix + fieldInfo.ProperNameShort) + " " +
              dbProvider.GetFieldType(fieldInfo.FieldType);
            // The field named GUID becomes the primary key, which ReplaceIfExists and the
            // GUID-based delete and update rely on.
            if (fieldInfo.FieldName == "GUID")
              sqlStr += " PRIMARY KEY";
            sqlStr += ",";
            fieldNames.Add(fieldInfo.ProperNameShort);
            catalogDef.AddColumn(fieldInfo.ProperNameShort, fieldInfo.FieldName, fieldInfo.FieldType, fieldInfo.Quantity);
          }
        }
        StringUtilities.JoinByString(fieldNames, "\n");
        // Drops the trailing comma. If no field has a ProperNameShort, sqlStr is empty and
        // Substring throws ArgumentOutOfRangeException.
        sqlStr = sqlStr.Substring(0, sqlStr.Length - 1);
        var sql = "CREATE TABLE " + tableName + " (" + sqlStr + ");";

        var cmd = DatabaseManager.Instance.Provider.GetCommand();
        cmd.CommandText = sql;
        cmd.CommandType = CommandType.Text;
        cmd.Connection = dbConnection;
        cmd.ExecuteNonQuery();
        cmd.Dispose();

        if (tableColumns != null)
        {
          // Later parts in the same bulk build see these columns and skip the schema query.
          tableColumns[tableName] = new HashSet<string>(fieldNames.Select(c => ColumnPrefix + c));
        }

        catalogDef.DisplayFields = comm.ListableFields;
        catalogDef.WhereByColumnFields = comm.WhereByColumnFields;
        catalogDef.FilterFields = comm.FilterFields;
      }
      else
      {
        // Missing columns go into one statement, for example ALTER TABLE TABLE_VALVES ADD <Size>
        // <type>, ADD <Rating> <type>; the trailing ", " is cut, and the statement runs only when
        // something is missing.
        catalogDef = (ILibraryTableComm)this[catTableName];
        List<FieldInfoPacket> toAdd = new List<FieldInfoPacket>();
        foreach (FieldInfoPacket fieldInfo in validDBFields)
        {
          // columnNames came from the schema upper-cased but ignores case, so prefix plus
          // ProperNameShort matches in any case.
          if (!String.IsNullOrEmpty(fieldInfo.ProperNameShort) && !columnNames.Contains(ColumnPrefix + fieldInfo.ProperNameShort))
          {
            toAdd.Add(fieldInfo);
            catalogDef.AddColumn(fieldInfo.ProperNameShort, fieldInfo.FieldName, fieldInfo.FieldType, fieldInfo.Quantity);
          }
        }

        var sql = "ALTER TABLE " + tableName;

        foreach (FieldInfoPacket fieldInfo in toAdd)
        {
          if (!String.IsNullOrEmpty(fieldInfo.ProperNameShort))
          {
            sql += " ADD " +
            dbProvider.QuoteIdentifier(ColumnPrefix + fieldInfo.ProperNameShort) + " " +
            dbProvider.GetFieldType(fieldInfo.FieldType) + ", ";
          }
        }
        if (toAdd.Count > 0)
        {
          sql = sql.Substring(0, sql.Length - 2) + ";\n";

          var cmd = DatabaseManager.Instance.Provider.GetCommand();
          cmd.CommandText = sql;
          cmd.CommandType = CommandType.Text;
          cmd.Connection = dbConnection;
          cmd.ExecuteNonQuery();
          cmd.Dispose();

          // Keeps the cached column set in step with the table, so later parts of the batch do not
          // add the same column again.
          columnNames.UnionWith(toAdd.Select(f => ColumnPrefix + f.ProperNameShort));
        }
        // Display and where-by fields become the distinct union of both comma lists: "Name,Size"
        // and "Name,Rating" yield Name, Size and Rating once each.
        if (catalogDef.DisplayFields != comm.ListableFields)
        {
          List<string> s = StringUtilities.SplitByComma(catalogDef.DisplayFields);
          s.AddRange(StringUtilities.SplitByComma(comm.ListableFields));
          catalogDef.DisplayFields = String.Join(",", s.Distinct().ToArray());
        }
        if (catalogDef.WhereByColumnFields != comm.WhereByColumnFields)
        {
          List<string> s = StringUtilities.SplitByComma(catalogDef.WhereByColumnFields);
          s.AddRange(comm.WhereByColumnFields.Split(',').ToList());
          catalogDef.WhereByColumnFields = String.Join(",", s.Distinct().ToArray());
        }
        if (catalogDef.FilterFields != comm.FilterFields)
        {
          // If the part's filter string contains the definition's string, the two are merged;
          // otherwise the definition falls back to "Type". Example: definition "Type" and part
          // "Type,Maker" merge, while definition "Maker" and part "Type" give "Type".
          if (comm.FilterFields.Contains(catalogDef.FilterFields)) // Type contained in FilterFields
            catalogDef.FilterFields = StringUtilities.MergeByComma(catalogDef.FilterFields, comm.FilterFields);
          else
            catalogDef.FilterFields = "Type";
        }
      }

      // Walks the filter tree one level per filter field, adding a child named after the part's
      // value where none exists. With FilterFields "Type,Maker" and a part with Type=Valve and
      // Maker=X, the path Filter/Valve/X ends up present.
      if (!string.IsNullOrEmpty(catalogDef.FilterFields))
      {
        IContainerComm catalogFilterComm = catalogDef.Filter;
        foreach (String propName in StringUtilities.SplitByComma(catalogDef.FilterFields))
        {
          String filter = comm.GetPropertyOrAtomValue(propName).ToString();
          if (!catalogFilterComm.Contains(filter))
          {
            IContainerComm newChild = new SimpleContainerComm();
            newChild.Name = filter;
            catalogFilterComm.Add(newChild);
          }
          catalogFilterComm = catalogFilterComm[filter] as IContainerComm;
        }
      }
    }

    #endregion Create/Insert

    #region Get Information about Parts

    [LaunchableMethod("Library")]
    public virtual string GetFullGuidPath(string catalog, string guid, ICommContext context)
    {
      // The catalog is not part of the path; every catalog shares the library container and the
      // GUID folders.
      return this.GetLibraryContainer(context) + System.IO.Path.DirectorySeparatorChar + GetGuidPath(guid);
    }

    [LaunchableMethod("Library")]
    public virtual string GetGuidPath(string guid)
    {
      // Hyphens are removed and the 32 remaining characters are split into 1, 3, 6, 6, 6 and 10,
      // each piece followed by a separator. 0123456789abcdef0123456789abcdef gives
      // 0/123/456789/abcdef/012345/6789abcdef/. A shorter string makes Substring throw
      // ArgumentOutOfRangeException.
      string simpleGuid = guid.Replace("-", "");

      int[] set = new int[] { 1, 3, 6, 6, 6, 10 };
      int absoluteIndex = 0;
      StringBuilder path = new StringBuilder();
      foreach (var indexLength in set)
      {
        path
          .Append(simpleGuid.Substring(absoluteIndex, indexLength))
          .Append(System.IO.Path.DirectorySeparatorChar);
        absoluteIndex += indexLength;
      }
      return path.ToString();
    }

    #endregion Get Information about Parts

    protected void createCatalog(String catalog, ICommContext context)
    {
      // A blank DocumentComm supplies the field set for the table when no typed document is given.
      createCatalog(catalog, new DocumentComm(), context);
    }

    /// <summary>
    /// Builds the table from the document's valid DB fields with GUID as primary key and adds each
    /// column to the catalog definition. Unlike verifyDatabaseIsReadyForComm, it issues RECREATE
    /// TABLE and upper-cases the whole name including TablePrefix. An empty field list makes
    /// Substring throw as there.
    /// </summary>
    protected void createCatalog(String catalog, IDocumentComm comm, ICommContext context)
    {
      var tableNameMixedCase = getTableName(catalog);
      var tableNameUpper = (TablePrefix + tableNameMixedCase).Replace(" ", "_").ToUpper();
      String sqlStr = string.Empty;
      ILibraryTableComm catalogDef = null;
      if (HasTable(catalog, context))
        catalogDef = GetTable(catalog, context);
      else if (!Contains(catalog))
      {
        catalogDef = new LibraryTableComm();
        catalogDef.Name = tableNameMixedCase;
        // A new definition gets the catalog name as both Name and TableName.
        catalogDef.TableName = tableNameMixedCase;
        this.Add(catalogDef);
      }
      else
        catalogDef = this[catalog] as ILibraryTableComm;

      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      List<String> fieldNames = new List<String>();
      List<FieldInfoPacket> validDBFields = comm.GetValidDBFields(context);
      foreach (FieldInfoPacket fieldInfo in validDBFields)
      {
        if (!String.IsNullOrEmpty(fieldInfo.ProperNameShort))
        {
          sqlStr +=
            dbProvider.QuoteIdentifier(ColumnPrefix + fieldInfo.ProperNameShort) + " " +
            dbProvider.GetFieldType(fieldInfo.FieldType);
          if (fieldInfo.FieldName == "GUID")
            sqlStr += " PRIMARY KEY";
          sqlStr += ",";
          fieldNames.Add(fieldInfo.ProperNameShort);
          catalogDef.AddColumn(fieldInfo.ProperNameShort, fieldInfo.FieldName, fieldInfo.FieldType, fieldInfo.Quantity);
        }
      }
      StringUtilities.JoinByString(fieldNames, "\n");
      sqlStr = sqlStr.Substring(0, sqlStr.Length - 1);
      var sql = "RECREATE TABLE " + tableNameUpper + " (" + sqlStr + ");";

      var cmd = DatabaseManager.Instance.Provider.GetCommand();
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        dbConnection.Open();
        cmd.CommandText = sql;
        cmd.CommandType = CommandType.Text;
        cmd.Connection = dbConnection;
        cmd.ExecuteNonQuery();
      }

      // These overwrite any earlier display and filter settings, which is why
      // createEmptyCatalogTables saves and puts them back.
      catalogDef.DisplayFields = comm.ListableFields;
      catalogDef.FilterFields = comm.FilterFields;
    }

    public void removeCatalog(string catalog, Boolean keepComm, ICommContext context)
    {
      // Empties the table with DELETE FROM but does not drop it. The definition is detached only
      // when keepComm is false and HasTable found the table.
      var tableNameUpper = getTableName(catalog).ToUpper();
      var tableNameActual = (TablePrefix + tableNameUpper).Replace(" ", "_");
      ILibraryTableComm catalogDef = null;
      if (HasTable(catalog, context))
        catalogDef = GetTable(catalog, context);

      IDatabaseConnect dbProvider = DatabaseManager.Instance.Provider;
      var sql = "DELETE FROM " + tableNameActual + ";";

      var cmd = dbProvider.GetCommand();
      using (DbConnection dbConnection = dbProvider.GetConnection(ConnectionString))
      {
        dbConnection.Open();
        cmd.CommandText = sql;
        cmd.CommandType = CommandType.Text;
        cmd.Connection = dbConnection;
        cmd.ExecuteNonQuery();
      }
      if (!keepComm && catalogDef != null)
      {
        catalogDef.RemoveFromParent();
      }
    }

    private String getTableName(String catalog)
    {
      // A null or empty catalog means the library's TableName, which defaults to "Default
      // Catalog".
      if (string.IsNullOrEmpty(catalog))
      {
        return TableName;
      }
      return catalog;
    }

    [LaunchableMethod("Library Advanced")]
    public virtual String GetScript(string catalog, string name, ICommContext context)
    {
      var path = GetLibraryContainer(context);
      // A file of that name in the library container wins; otherwise the application resource of
      // that name is decoded as ASCII.
      if (File.Exists(path + System.IO.Path.DirectorySeparatorChar + name))
      {
        return File.ReadAllText(GetLibraryContainer(context) + System.IO.Path.DirectorySeparatorChar + name);
      }
      var bytes = context.CurrentApplication.GetResourceAsBytes(name);
      return Encoding.ASCII.GetString(bytes);
    }

    protected virtual void attachFile(string catalog, IFileComm comm, ICommContext context)
    {
      // The file is written into the folder of the document that owns the atom, the same GUID
      // folder as its comm.xml; an atom without an owning document is skipped.
      IDocumentComm parentGuidComm = (IDocumentComm)comm.GetParentGuid();
      if (parentGuidComm != null)
      {
        String path = this.GetLibraryContainer(context);
        String commPath = path + System.IO.Path.DirectorySeparatorChar + this.GetGuidPath(parentGuidComm.GUID);
        if (!Directory.Exists(commPath))
        {
          Directory.CreateDirectory(commPath);
        }
        comm.GetFile(commPath, context);
      }
    }

    public void RenameTable(string newName, string oldName, ICommContext context)
    {
      // The parameters arrive as (newName, oldName) but are passed on as (oldName, newName).
      m_sqlConnect.ChangeName(this, oldName, newName, context);
    }

  }
}
