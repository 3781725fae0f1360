/*
 * Lists five named states with explicit integer values from 0 to 4.
 */
namespace Pririno.MhtmlLib.IO
{
	public enum ReadState
	{
		Closed = 0,
		EndOfFile = 1,
		Error = 2,
		Initial = 3,
		Interactive = 4
	}
}
