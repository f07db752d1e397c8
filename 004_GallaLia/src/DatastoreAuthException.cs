using System;

namespace GallaLia
{
    /// <summary>
    /// Exception thrown when a 401 is encountered when hitting the
    /// Web Service
    /// </summary>
    public class DatastoreAuthException : Exception
    {
        /// <summary>
        /// URI of the caller that caused the exception
        /// Taken from the 401 response the Web Service returns.
        /// </summary>
        public Uri ResponseUri => InnerException is System.Net.WebException exception ? exception.Response?.ResponseUri : null;

        /// <summary>
        /// <inheritdoc cref="DatastoreAuthException"/>
        /// </summary>
        public DatastoreAuthException() : base()
        {
        }

        /// <summary>
        /// <inheritdoc cref="DatastoreAuthException"/>
        /// </summary>

        public DatastoreAuthException(string message) : base(message)
        {
        }

        /// <summary>
        /// <inheritdoc cref="DatastoreAuthException"/>
        /// </summary>
        public DatastoreAuthException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
