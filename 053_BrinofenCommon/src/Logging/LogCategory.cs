namespace Brinofen.Common.Logging
{
    /// <summary>
    /// Log categories, indicate various sides of the application, for example:
    /// MxQrouter (service)
    /// win forms application
    /// polling service
    /// ect.
    /// </summary>
    public enum LogCategory
    {
        /// <summary>
        /// General logging category
        /// </summary>
        General,

        /// <summary>
        /// MxQrouter webservice logging category
        /// </summary>
        MxQrouter,

        /// <summary>
        /// ServerManager logging category
        /// </summary>
        ServerManager,

        /// <summary>
        /// Polling webservice logging category
        /// </summary>
        Polling,

        /// <summary>
        /// Webservice logging category
        /// </summary>
        Webservice,

        /// <summary>
        /// /System Error
        /// </summary>
        SystemError,

        /// <summary>
        /// The categories from here on have no description.
        /// </summary>
        OfflineCashup,

        MxClient,

        /// <summary>
        /// Trace is a category value, separate from the ToTrace methods.
        /// </summary>
        Trace,

        Mobile,

        Application
    }
}
