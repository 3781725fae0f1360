namespace Pririno.MhtmlLib.Media.Artifacts
{
	/// <summary>
	/// Represents the various kinds of languages found on web sites.
	/// </summary>
	public enum ScriptFormat
	{
        /// <summary>
        /// JavaScript
        /// </summary>
		JavaScript,

        /// <summary>
        /// Visual Basic Script
        /// </summary>
		VBScript,

        /// <summary>
        /// Not known, and thus the default condition
        /// </summary>
		Unknown
	}
}
