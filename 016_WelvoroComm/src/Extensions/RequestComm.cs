/*
 * Describes one request against a named library and runs it in Execute. The request holds two SQL
 * expression children, stored under fixed names, plus an action, paging values, a sort field and a
 * library name. Execute requires the parent to be an IPackageComm, and it looks up the library by
 * LibraryName in the current application. It sets the library's column prefix on both expressions,
 * then dispatches on Action to the matching library call. Count actions add an IntegerComm named
 * "CommCount" to the package's result.
 */
using System;
using System.Collections.Generic;
using Welvoro.Comm.Atoms;
using Welvoro.Comm.Guids;
using Welvoro.Comm.Base;
using Welvoro.Comm.Commands;
using Welvoro.Comm.Containers;
using Welvoro.Comm.Context;

namespace Welvoro.Comm.Extensions
{
    /**
     * \addtogroup Instructions 
     *  @{
     */

    /**
     * \addtogroup Requests 
     *  @{
     */

    /**
	* \brief A RequestComm describes a single discrete Welvoro Request. 
	* Gets executed during ProcessServerRequests()
	* 
	* 
	* A RequestComm describes the action and arguments of a single request. 
	* However, the request itself does not know how it is handled. The request
	* which has a RequestAction of RequestAction.Query contains a SQLExpressionComm
	* who's expression will be used by the Welvoro Library handling the query. 
	*/
    public class RequestComm : ContainerComm, IRequestComm
    {
        ///COMPLETE
        public ISQLExpressionComm WhereExpression
        {
            // Reads the named child; the cast throws if that child has been replaced by something
            // other than an ISQLExpressionComm.
            get { return (ISQLExpressionComm)this["WhereExpression"]; }
            set { this["WhereExpression"] = value; }
        }

        ///COMPLETE
        public ISQLExpressionComm SetExpression
        {
            get { return (ISQLExpressionComm)this["SetExpression"]; }
            set { this["SetExpression"] = value; }
        }

        private RequestAction m_action;
        /// <summary>
        /// Stored as a string of up to 50 characters in the object's state.
        /// </summary>
        [StateProperty(FieldTypes.String50)]
        public RequestAction Action
        {
            get { return m_action; }
            set { m_action = value; }
        }

        /// <summary>
        /// Both paging values start at 0 in the constructor.
        /// </summary>
        private int m_pageStartRow;
        private int m_pageSize;
        [StateProperty(FieldTypes.Integer)]
        public int PageSize
        {
            get { return m_pageSize; }
            set { m_pageSize = value; }
        }

        [StateProperty(FieldTypes.Integer)]
        public int PageStartRow
        {
            get { return m_pageStartRow; }
            set { m_pageStartRow = value; }
        }
        private string m_sortField;
        [StateProperty(FieldTypes.String50)]
        public string SortField
        {
            get { return m_sortField; }
            set { m_sortField = value; }
        }
        private string m_libraryName;
        [StateProperty(FieldTypes.String255)]
        public string LibraryName
        {
            get { return m_libraryName; }
            set { m_libraryName = value; }
        }

        /// <summary>
        /// COMPLETE
        /// </summary>
        public RequestComm()
        {
            // add the standard query string attrib on instantiation
            base.Add("WhereExpression", new SQLExpressionComm());
            // Both expressions are created up front, so the properties and Execute always find
            // them under their names.
            base.Add("SetExpression", new SQLExpressionComm());
            m_sortField = "";
            m_pageStartRow = 0;
            m_pageSize = 0;
        }

        /// <summary>
        /// COMPLETE
        /// </summary>
        /// <param name="context"></param>
        public virtual void Execute(ICommContext context)
        {
            // Throws an InvalidCastException if the request's parent is not an IPackageComm, or a
            // NullReferenceException on the next lines if there is no parent.
            IPackageComm package = (IPackageComm)this.Parent;
            // LibraryName must name an ILibraryComm in the current application, or the cast or the
            // calls below fail.
            ILibraryComm ac = (ILibraryComm)context.CurrentApplication[LibraryName];
            IResultComm resultGuid = package.Result;
            ISQLExpressionComm setExp = (ISQLExpressionComm)this["SetExpression"];
            ISQLExpressionComm whereExp = (ISQLExpressionComm)this["WhereExpression"];

            // The prefix is reapplied on every run, so each expression always uses the prefix of
            // the library the request is sent to.
            whereExp.Prefix = ac.ColumnPrefix;
            setExp.Prefix = ac.ColumnPrefix;

            // Starts empty, so GetComms asks the library for an empty GUID list.
            List<string> guidList = new List<string>();

            // Perform the requested action on the Welvoro library.
            switch (Action)
            {
                case RequestAction.CountAll:
                    {
                        IntegerComm ic = new IntegerComm();
                        ic.Name = "CommCount";
                        // Passes an empty string, with no where expression, to count every entry.
                        ic.Value = ac.GetCommCount("", context);
                        resultGuid.Add(ic);
                    }
                    break;
                case RequestAction.CountWhere:
                    {
                        IntegerComm ic = new IntegerComm();
                        ic.Name = "CommCount";
                        ic.Value = ac.GetCommCountWhere(whereExp, context);
                        resultGuid.Add(ic);

                        StringComm sc = new StringComm();
                        sc.Name = "Where";
                        sc.Value = whereExp.ExpressionText;
                    }
                    break;
                case RequestAction.QueryAllPagination:
                    // Paging and sorting come from this request, with true passed as the fourth
                    // argument and an empty list as the sixth.
                    ac.GetPagedCommList(this.PageStartRow, this.PageSize, this.SortField, true, "", new List<String>(), context);
                    break;
                case RequestAction.QueryWherePagination:
                    ac.GetPagedCommListWhere(this.PageStartRow, this.PageSize, this.SortField, true, whereExp, new List<String>(), context);
                    break;
                case RequestAction.GetComms:
                    ac.GetCommsFromGuids("", guidList, context);
                    break;
                case RequestAction.Insert:
                    // Walks every child of the package and inserts only the ones that are
                    // IDocumentComm.
                    for (int i = 0; i < package.Count; i++)
                    {
                        if (package[i] is IDocumentComm)
                            ac.InsertInLibrary("", (IDocumentComm)package[i], context);
                    }
                    break;
                case RequestAction.Query:
                    // Query and QueryGuidsOnly make the same search call.
                    guidList = ac.SearchInLibrary(whereExp, context);
                    break;
                case RequestAction.QueryGuidsOnly:
                    guidList = ac.SearchInLibrary(whereExp, context);
                    break;
                case RequestAction.QueryDBOnly:
                    guidList = ac.SearchInLibrary(whereExp, context);
                    // After the search, the found GUIDs are passed on to fetch the matching
                    // objects.
                    ac.GetCommsFromGuids("", guidList, context);
                    break;
                case RequestAction.Delete:
                    guidList = ac.DeleteFromLibrary(whereExp, context);
                    break;
                case RequestAction.Update:
                    // Update is the only action that uses the set expression; the GUIDs returned
                    // are appended to the list.
                    guidList.AddRange(ac.UpdateLibrary(setExp, whereExp, context));
                    break;
                case RequestAction.QueryFieldsOnly:
                    // These actions reach Execute but make no library call here.
                    break;
                case RequestAction.TextSearch:
                    break;
                case RequestAction.Ping:
                    break; // here just for completeness and to avoid compiler warn.
                case RequestAction.GetLibraryData:
                    break; // here just for completeness and to avoid compiler warn.
                case RequestAction.GetMajorIds:
                    break; //here for library major ids.
            }
        }
    }

    /** @} */
    /** @} */
}
