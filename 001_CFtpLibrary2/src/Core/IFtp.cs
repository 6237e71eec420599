using System;
using System.IO;
using CFtpLibrary2.Core;

namespace CFtpLibrary2.Core
{
    /// <summary>
    /// Contract for one FTP session covering connection, browsing, transfer and remote file
    /// management. Progress and results are also reported through the events below.
    /// </summary>
    public interface IFtp
    {
        #region Events
        event StateChangedEventHandler StateChanged;
        event ErrorOccuredEventHandler ErrorOccured;
        event ResponseReceivedEventHandler ResponseReceived;
        event CommandSentEventHandler CommandSent;
        event ListingCompleteEventHandler ListingComplete;
        event FileTransferProgressEventEventHandler FileTransferProgressEvent;
        event AddFileToQueueEventHandler AddFileToQueue;
        #endregion

        #region Properties


        /// <summary>
        /// Gets the current FTP connection settings.
        /// </summary>
        IFtpDetails FtpDetails { get; set; }

        #endregion

        #region Methods
        /// <summary>
        /// Not the same member as GetFileCreateTime further down. This one also takes the
        /// Downloaded flag that the two-argument GetList takes.
        /// </summary>
        string GetFileCreatedTime(string RemotePath, bool Downloaded);
        /// <summary>
        /// Connects to the FTP server
        /// </summary>
        bool Connect();
        /// <summary>
        /// Disconnects from the FTP server
        /// </summary>
        void Disconnect();

        /// <summary>
        /// Gets the details of curent FTP connection.
        /// </summary>
        IFtpConnectionStatus ConnectionStatus { get; }

        /// <summary>
        /// gets the connection settings for current FTP connection
        /// </summary>
        CFtpConnectionSettings ConnectionSettings { get; set; }

        /// <summary>
        /// refreshes the list of file and folders in current directory
        /// </summary>
        void RefreshCurrentDirectory();

        /// <summary>
        /// creates the given directory under the current directory
        /// </summary>
        /// <param name="Name">directory name</param>
        bool CreateDirectory(string Name);

        /// <summary>
        /// deletes the give file from the current directory
        /// </summary>
        /// <param name="name">file name</param>
        bool DeleteFile(string name);
        /// <summary>
        /// deletes the given folder recurively i.e including all the files and folder under the given folder.
        /// </summary>
        /// <param name="fullRemotePath">path of folder</param>
        bool RecursiveDeleteFolder(string fullRemotePath);
        /// <summary>
        /// Downloads file with the given path
        /// </summary>
        /// <param name="fullRemoteFilePath"> full path of the file to download</param>
        /// <param name="FullLocalDirectoryPath">the local directory to save file</param>
        /// <param name="action">the action to adopt if file already exist in the destination</param>
        bool DownloadFile(string fullRemoteFilePath, string FullLocalDirectoryPath, long TotalBytes, FtpTransferAction action, ref string DownloadedFilePath);

        /// <summary>
        /// renames the old file/directory to new file
        /// </summary>
        /// <param name="oldName">the old file/directory name</param>
        /// <param name="newName">new file/directory name</param>
        bool Rename(string oldName, string newName);

        /// <summary>
        /// changes the current directory to given directory
        /// </summary>
        /// <param name="FullRemoteDirectoryPath">full path of the directory where to go</param>
        bool ChangeDirectory(string FullRemoteDirectoryPath, bool AfterCompleteGotoIdleState);

        /// <summary>
        /// Unlike DownloadFile, this takes no total size and no action for an existing file. The
        /// destination is a remote directory, not a file path.
        /// </summary>
        bool UploadFile(string FullLocalFilePath, string FullRemoteDirectoryPath);
        /// <summary>
        /// Downloads a directory from the FTP server.
        /// </summary>
        bool DownloadDirectory(string FullRemoteDirectoryPath, string FullLocalDirectoryPath, string Comment, bool IsManual);

        /// <summary>
        /// The local path comes first here, the reverse of DownloadDirectory, which takes the
        /// remote path first.
        /// </summary>
        bool DownloadUsingLog(string FullLocalDirectoryPath, string FullRemoteDirectoryPath);

        /// <summary>
        /// The local path comes first, matching UploadFile.
        /// </summary>
        bool UploadDirectory(string FullLocalDirectoryPath, string FullRemoteDirectoryPath);

        void Abort();
        /// <summary>
        /// explores the specified path on both the local and remote space
        /// </summary>
        /// <param name="FullRemotePath">full remote path to expore</param>
        /// <param name="FullLocalPath">local path to comapre</param>
        bool ExplorePath(string FullRemotePath, string FullLocalPath, string Comment);

        bool GetConnectionTimeOut(Boolean raiseerror);

        /// <summary>
        /// deletes the specified directory on the FTP server
        /// </summary>
        /// <param name="path">full remote path of the directory to be deleted</param>
        bool DeleteDirectory(string path);

        /// <summary>
        /// Permission comes before Path, the reverse of most members here, which take the path
        /// first.
        /// </summary>
        bool ChangeFileAttributes(string Permission, string Path);
        /// <summary>
        /// Returns the current date-time of the FTP server
        /// </summary>
        string GetServerTime(string Path);

        /// <summary>
        /// lists the file/directories in the current directory in the file list box
        /// </summary>
        bool ListCurrentDirectory();
        #endregion


        #region Properties

        /// <summary>
        /// Duplicates IFtpConnectionStatus.IsConnected at the session level.
        /// </summary>
        bool IsConnected { get; }
        /// <summary>
        /// The only writable flag of the three, so callers can change it directly.
        /// </summary>
        bool IsBusy { get; set; }
        bool IsTransferring { get; }

        #endregion

        /// <summary>
        /// Differs from GetFileCreatedTime by name and by having no Downloaded flag, so check which
        /// one a caller needs.
        /// </summary>
        string GetFileCreateTime(string path);
        void RemoveCache(string path);
        /// <summary>
        /// Directory is passed by ref, so the implementation may replace the caller's instance, not
        /// only fill it.
        /// </summary>
        bool GetList(ref CFtpDirectory Directory, bool Downloaded);

        /// <summary>
        /// Overload without the Downloaded flag.
        /// </summary>
        bool GetList(ref CFtpDirectory Directory)
        ;
        bool ConnectionStatusFromServer();
    }
}
