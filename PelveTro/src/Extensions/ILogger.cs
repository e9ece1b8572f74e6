namespace System
{
    /// <summary>The logger contract that 016's Logger implements (the same calls as Caliburn.Micro's ILog).</summary>
    public interface ILogger
    {
        void Info(string format, params object[] args);
        void Warn(string format, params object[] args);
        void Error(Exception exception);
    }
}
