/*
 * Report states numbered explicitly from Unknown at 0 to CommunicationError at 36. Because every
 * member has a fixed number, inserting a new member anywhere does not shift the values of the
 * others.
 */
namespace Welvoro.CoolSim.Comms
{
	public enum ReportStatus
	{
        Unknown = 0,
        NotFound = 1,
		NotFinished = 2,
		Failed = 3,
		Success = 4,
		One = 5,
		Eleven = 6,
		Ten = 7,
		Two = 8,
		TwoOneOne = 9,
		TwoTwoOne = 10,
		TwoThreeOne = 11,
		TwoFourOne = 12,
		TwoOneZero = 13,
		TwoTwoZero = 14,
		TwoThreeZero = 15,
		TwoFourZero = 16,
		TwentyOne = 17,
		Twenty = 18,
		Three = 19,
		ThirtyOne = 20,
		Thirty = 21,
		Four = 22,
		FourtyOne = 23,
		Fourty = 24,
		FiftyOne = 25,
		Fifty = 26,
		Sixty = 27,
		SixtyOne = 28,
		SixtyTwo = 29,
		Seventy = 30,
		SeventyOne = 31,
		InQueue = 32,
		DownloadFailed = 33,
		DownloadCompleted = 34,
		ConnectionError = 35,
		CommunicationError = 36
	}
}
