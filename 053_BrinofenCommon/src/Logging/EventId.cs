namespace Brinofen.Common.Logging
{
    /// <summary>
    /// Indicates the type of event, for example WinForms event, WebForms event, error, business logic warning, ect
    /// </summary>
	public enum EventId
	{
		/// <summary>
		/// Any event which is raised within the Windows Forms client application
		/// </summary>
		WinFormsEvent = 0,

		/// <summary>
		/// Any event which is raised from a web application
		/// </summary>
		WebEvent = 1,

		/// <summary>
		/// A data error
		/// </summary>
		DataError = 2,

		/// <summary>
		/// Business logic
		/// </summary>
		BusinessLogic = 3,

		/// <summary>
		/// Service events
		/// </summary>
		Service = 4,
	    
        /// <summary>
	    /// Server Manager events
	    /// </summary>
	    ServerManager = 5,
	    
        /// <summary>
	    /// Unspecified event
	    /// </summary>
	    Unspecified = 6
    }
}
