namespace Welvoro.Comm.Containers
{
	/// <summary>
	/// Stages are numbered in run order, so the ordinal comparisons follow job progress; Completed
	/// follows the last stage, once every stage is done.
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
		DownloadReport = 7,
		Completed = 8
	}
}
