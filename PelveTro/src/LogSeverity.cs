/*
 * Three log severity levels ordered by value: Info 0, Warn 1, Error 2.
 */
namespace PelveTro
{
    public enum LogSeverity
    {
        Info = 0,
        Warn = 1,
        Error = 2
    }
}
