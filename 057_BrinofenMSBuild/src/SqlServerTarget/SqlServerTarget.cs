namespace Brinofen.MSBuild.SqlServerTarget
{
	/// <summary>
	/// The numeric values are fixed explicitly, so reordering the members does not change the
	/// values stored for them.
	/// </summary>
	public enum ParseMode
	{
        /// <summary>
        /// Parse all files
        /// </summary>
        AllFiles = 0,
        /// <summary>
        /// Parse only changed files
        /// </summary>
		ChangedFiles = 1, 
        /// <summary>
        /// Do not parse any files
        /// </summary>
		None = 2
	}

}
