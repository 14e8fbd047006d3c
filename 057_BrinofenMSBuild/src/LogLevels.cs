namespace Brinofen.MSBuild {
    /// <summary>
    /// Priorities of task messages, matched against the task's LogLevel (1 to 3): a message is
    /// written when its priority is at or below the level.
    /// </summary>
    public enum LogLevels {
        Low = 1,
        Normal = 2
    }
}
