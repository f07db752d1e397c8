using System;

namespace GallaLia
{
    /// <summary>
    /// Exception thrown when the Web Service reports an internal server error
    /// </summary>
    public class DatastoreInternalException : Exception
    {
        /// <summary>
        /// URI of the caller that caused the exception
        /// </summary>
        public Uri ResponseUri => InnerException is System.Net.WebException exception ? exception.Response?.ResponseUri : null;

        /// <summary>
        /// <inheritdoc cref="DatastoreInternalException"/>
        /// </summary>
        public DatastoreInternalException() : base()
        {
        }

        /// <summary>
        /// <inheritdoc cref="DatastoreInternalException"/>
        /// </summary>

        public DatastoreInternalException(string message) : base(message)
        {
        }

        /// <summary>
        /// <inheritdoc cref="DatastoreInternalException"/>
        /// </summary>
        public DatastoreInternalException(string message, Exception innerException) : base(message, innerException)
        {
        }
    }
}
