namespace Welvoro.Comm.Containers
{
	/// <summary>
	/// Stages are numbered in run order, so the ordinal comparisons follow job progress.
	/// </summary>
	public enum ReportStage
	{
		NotStarted = 0,
		JobUpload = 1,
		InputFileGeneration = 2,
		MeshGeneration = 3,
		CFDSimulation = 4,
		GraphicsGeneration = 5,
		ReportGeneration = 6,
		DownloadReport = 7
	}
}
