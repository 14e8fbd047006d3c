using System.Configuration;

namespace Brinofen.Configuration
{
    /// <summary>
    /// Provides a layer for shared testability.
    /// </summary>
    public interface IConfigurationProvider
    {
        /// <summary>
        /// Gets the specified configuration section.
        /// </summary>
        /// <param name="name">The section name.</param>
        /// <returns>The configuration section.</returns>
        object GetSection(string name);

        /// <summary>
        /// Gets the application settings for app.config and web.config.
        /// </summary>
        KeyValueConfigurationCollection AppSettings { get; }
    }
}
