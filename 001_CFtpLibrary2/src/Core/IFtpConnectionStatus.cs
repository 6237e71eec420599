namespace CFtpLibrary2.Core
{
    /// <summary>
    /// Every member is get-only, so callers cannot change the connection through this view.
    /// </summary>
    public interface IFtpConnectionStatus
    {
        #region Properties

        /// <summary>
        /// Gets current directory of the server.
        /// </summary>
        string CurrentDirectory { get; }

        /// <summary>
        /// Gets home directory.
        /// </summary>
        string HomeDirectory { get; }

        /// <summary>
        /// Gets IP Address of server.
        /// </summary>
        string IPAddress { get; }

        /// <summary>
        /// Gets whether the connection is active.
        /// </summary>
        bool IsConnected { get; }

        /// <summary>
        /// Gets whether the resume supported by server or not.
        /// </summary>
        bool IsResumeSupported { get; }

        /// <summary>
        /// Gets the information about the server.
        /// </summary>
        string ServerInformation { get; }
        #endregion
    }
}
