// Stands in for LogoFX.Async: Error, AsyncResponceEventArgs(<T>), ResultCallback(<T>) (LogoFX library, not served).
using System;

namespace LogoFX.Async
{
    /// <summary>The error of an asynchronous call: a message and the exception behind it, if any.</summary>
    public class Error
    {
        public Error(string description) : this(description, null) { }

        public Error(string description, Exception exception)
        {
            Description = description;
            Exception = exception;
        }

        public string Description { get; private set; }
        public Exception Exception { get; private set; }

        public override string ToString()
        {
            return Exception == null ? Description : Description + ": " + Exception.Message;
        }
    }

    /// <summary>Result of an asynchronous call that returns no value: Error is null on success.</summary>
    public class AsyncResponceEventArgs : EventArgs
    {
        public AsyncResponceEventArgs() { }

        public AsyncResponceEventArgs(string errorDescription) : this(errorDescription, null) { }

        public AsyncResponceEventArgs(string errorDescription, Exception exception)
        {
            Error = new Error(errorDescription, exception);
        }

        public Error Error { get; set; }
    }

    /// <summary>Result of an asynchronous call that returns a T: Responce on success, Error on failure.</summary>
    public class AsyncResponceEventArgs<T> : AsyncResponceEventArgs
    {
        public AsyncResponceEventArgs() { }

        public AsyncResponceEventArgs(T responce)
        {
            Responce = responce;
        }

        public AsyncResponceEventArgs(string errorDescription, Exception exception) : base(errorDescription, exception) { }

        public T Responce { get; set; }
    }

    public delegate void ResultCallback(AsyncResponceEventArgs e);

    public delegate void ResultCallback<T>(AsyncResponceEventArgs<T> e);
}
