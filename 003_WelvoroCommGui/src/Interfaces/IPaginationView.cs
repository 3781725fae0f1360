/*
 * Fills a paged view from a data table with some columns hidden, and sets the current page, row
 * limit and total.
 */
using System.Data;
using System.Collections.Generic;

namespace Welvoro.Comm.Gui.Interfaces
{
	public interface IPaginationView
	{
		void SetFromTable( DataTable table, List<string> hiddenColumns );
		void SetPageInfo( int curPage, int maxRows, int totalItems );
	}
}
