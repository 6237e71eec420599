/*
 * Runs one SFTP session over an SSH.NET SftpClient behind the IFtp members. Each call is turned
 * into client requests, and results are reported through events and return values instead of
 * exceptions. Connect builds the client from the site details. Most public operations set m_IsBusy
 * and end by raising an IDLE state, which is what clears the flag. Relative paths are resolved
 * against ConnectionStatus.CurrentDirectory by AbsolutePath. Listings become ls -l style lines for
 * CFtpDirectory and are cached per directory. The folder jobs only queue files through
 * AddFileToQueue, while DownloadFile and UploadFile copy the data and mark the site's snapshot
 * before and after.
 */
using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;
using CFtpLibrary2.Core;
using CFtpLibrary2.Common;
using Renci.SshNet;
using Renci.SshNet.Common;
using Renci.SshNet.Sftp;

namespace CFtpLibrary2.SSH.SFtp
{
    /// <summary>
    /// The IFtp session for SFTP (SSH2) sites, on SSH.NET. It raises the same events as CFtp and
    /// hands directories on as CFtpDirectory built from "ls -l" style lines.
    /// </summary>
    public class MeldeMex : IFtp
    {
        #region "Events"

        public event StateChangedEventHandler StateChanged;
        public event ErrorOccuredEventHandler ErrorOccured;
#pragma warning disable 67
        public event ResponseReceivedEventHandler ResponseReceived;
#pragma warning restore 67
        public event CommandSentEventHandler CommandSent;
        public event ListingCompleteEventHandler ListingComplete;
        public event FileTransferProgressEventEventHandler FileTransferProgressEvent;
        public event AddFileToQueueEventHandler AddFileToQueue;

        #endregion

        /// <summary>
        /// The connection target. It is replaced through FtpDetails before Connect, which reads
        /// Host, Port, Username and Password from it.
        /// </summary>
        private CFtpDetails m_FtpDetails = new CFtpDetails();
        private CFtpConnectionStatus m_ConnectionStatus = new CFtpConnectionStatus();
        private CFtpConnectionSettings m_ConnectionSettings = new CFtpConnectionSettings();
        /// <summary>
        /// Listings keyed by directory path. GetList(bool) fills it, and RemoveCache drops an entry
        /// so the next listing goes back to the server.
        /// </summary>
        private CFtpCache m_FtpCache = new CFtpCache();
        /// <summary>
        /// Null until Connect succeeds and again after Close. Members that use it without a check
        /// throw NullReferenceException when disconnected, and most of them catch and log that.
        /// </summary>
        private SftpClient m_Client;
        /// <summary>
        /// Set by most public operations and cleared only when RaiseStateChangedEvent reports IDLE;
        /// Abort reads it.
        /// </summary>
        private bool m_IsBusy = false;
        private bool m_IsTransferring = false;
        /// <summary>
        /// Read by Copy after each chunk. It is cleared by Copy when Copy throws, and by Connect.
        /// </summary>
        private bool m_FlagAbort = false;

        #region "Properties"

        public IFtpDetails FtpDetails
        {
            get { return m_FtpDetails; }
            // The cast throws InvalidCastException for any IFtpDetails other than CFtpDetails.
            set { m_FtpDetails = (CFtpDetails)value; }
        }

        public IFtpConnectionStatus ConnectionStatus
        {
            get { return m_ConnectionStatus; }
        }

        public CFtpConnectionSettings ConnectionSettings
        {
            get { return m_ConnectionSettings; }
            set { m_ConnectionSettings = value; }
        }

        public bool IsConnected
        {
            get { return m_ConnectionStatus.IsConnected; }
        }

        public bool IsBusy
        {
            get { return m_IsBusy; }
            set { m_IsBusy = value; }
        }

        public bool IsTransferring
        {
            get { return m_IsTransferring; }
        }

        #endregion

        #region "Connection"

        /// <summary>
        /// An existing session is closed first, so a second Connect call gives a fresh client.
        /// </summary>
        public bool Connect()
        {
            if (m_ConnectionStatus.IsConnected)
            {
                Disconnect();
            }
            m_FlagAbort = false;
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.CONNECTING, "Connecting to " + m_FtpDetails.Host + " ...");
            try
            {
                ConnectionInfo info = new ConnectionInfo(m_FtpDetails.Host, m_FtpDetails.Port, m_FtpDetails.Username,
                    new PasswordAuthenticationMethod(m_FtpDetails.Username, m_FtpDetails.Password));
                // The connection timeout from ConnectionSettings, in seconds, is also used as the
                // per-request operation timeout.
                info.Timeout = TimeSpan.FromSeconds(m_ConnectionSettings.ConnectionTimeout);
                m_Client = new SftpClient(info);
                m_Client.OperationTimeout = info.Timeout;
                m_Client.Connect();
                m_ConnectionStatus.IsConnected = true;
                // This is the host as given to the connection, not a resolved address.
                m_ConnectionStatus.IPAddress = m_Client.ConnectionInfo.Host;
                m_ConnectionStatus.ServerInformation = m_Client.ConnectionInfo.ServerVersion;
                // SFTP can read and write at any offset, so resume is always reported as
                // supported; DownloadFile depends on seeking.
                m_ConnectionStatus.IsResumeSupported = true;
                // The server's starting directory becomes both the home and the current directory,
                // which AbsolutePath uses as its base.
                m_ConnectionStatus.HomeDirectory = m_Client.WorkingDirectory;
                m_ConnectionStatus.CurrentDirectory = m_Client.WorkingDirectory;
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.CONNECTED, "Connected to " + m_FtpDetails.Host);
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.LOGGEDIN, "Login complete");
                return true;
            }
            catch (SshAuthenticationException e)
            {
                CFtpLog.LogMessage(e.Message, "Connect in SFTP");
                RaiseErrorOccuredEvent("Unable to Logged in...");
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.NOTLOGGEDIN, "Could not login to " + m_FtpDetails.Host);
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "Connect in SFTP");
                RaiseErrorOccuredEvent("Unable to connect.");
            }
            // Close disposes the half-built client. IsConnected is still false at this point, so
            // no NOTCONNECTED state is raised.
            Close();
            return false;
        }

        public void Disconnect()
        {
            try
            {
                if (m_Client != null && m_Client.IsConnected)
                {
                    m_Client.Disconnect();
                }
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "Disconnect in SFTP");
            }
            Close();
        }

        /// <summary>
        /// Disposes the client and ignores any error. NOTCONNECTED is raised only on the change
        /// from connected to disconnected, so repeated Close calls report the loss once.
        /// </summary>
        private void Close()
        {
            if (m_Client != null)
            {
                try
                {
                    m_Client.Dispose();
                }
                catch
                {
                }
                m_Client = null;
            }
            if (m_ConnectionStatus.IsConnected)
            {
                m_ConnectionStatus.IsConnected = false;
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.NOTCONNECTED, "Disconnected");
            }
        }

        /// <summary>
        /// Has no effect while idle. During a transfer, Copy sees the flag after the chunk it is
        /// writing and throws.
        /// </summary>
        public void Abort()
        {
            if (m_IsBusy)
            {
                m_FlagAbort = true;
            }
        }

        /// <summary>
        /// Sends a keep-alive; like CFtp it returns false.
        /// </summary>
        public bool ConnectionStatusFromServer()
        {
            try
            {
                // With no client, m_Client is null and the call throws; the catch then closes the
                // session.
                SendCommand("KEEPALIVE");
                m_Client.SendKeepAlive();
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "ConnectionStatusFromServer in SFTP");
                Close();
            }
            return false;
        }

        /// <summary>
        /// True while the connection stands idle; a dropped connection is closed.
        /// </summary>
        public bool GetConnectionTimeOut(bool raiseerror)
        {
            // Checks only the client's own connection flag, so no request is sent to the server.
            if (m_Client == null || !m_Client.IsConnected)
            {
                Close();
                return false;
            }
            return true;
        }

        #endregion

        #region "Browsing"

        public bool ChangeDirectory(string FullRemoteDirectoryPath, bool AfterCompleteGotoIdleState)
        {
            m_IsBusy = true;
            // IDLE, and with it m_IsBusy = false, is raised only on request. A caller that lists
            // right after the change keeps the session busy until that listing ends.
            bool result = ProcessCWD(FullRemoteDirectoryPath);
            if (AfterCompleteGotoIdleState)
            {
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            }
            return result;
        }

        public bool ListCurrentDirectory()
        {
            return GetList(false);
        }

        public void RefreshCurrentDirectory()
        {
            m_IsBusy = true;
            // ForceRefresh bypasses the cache, and IDLE is raised only when the listing succeeded.
            if (GetList(true))
            {
                RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            }
        }

        public void RemoveCache(string path)
        {
            // FindCacheIndex returns -1 when nothing is cached for path, and then nothing is
            // removed.
            int i = m_FtpCache.FindCacheIndex(path);
            if (i >= 0)
            {
                m_FtpCache.RemoveCache(i);
            }
        }

        public bool GetList(ref CFtpDirectory Directory)
        {
            return GetList(ref Directory, false);
        }

        public bool GetList(ref CFtpDirectory Directory, bool Downloaded)
        {
            try
            {
                // Lists the current directory straight from the server and bypasses m_FtpCache. On
                // failure Directory keeps its old value.
                Directory = ListDirectory(m_ConnectionStatus.CurrentDirectory, Downloaded);
                return true;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "GetList in SFTP");
                return false;
            }
        }

        /// <summary>
        /// Serves the current directory from m_FtpCache unless ForceRefresh is set. On a miss, or
        /// when forced, the server is listed and the result is stored: added for a new path,
        /// replaced in place for a refresh. Both routes end in ListingComplete, with a message only
        /// when the cache answered; a failed listing raises LIST ERROR instead.
        /// </summary>
        private bool GetList(bool ForceRefresh)
        {
            CFtpDirectory ftpDir = null;
            string message = "";
            int cacheIndex = m_FtpCache.FindCacheIndex(m_ConnectionStatus.CurrentDirectory);
            bool gotlist;
            if (cacheIndex == -1 || ForceRefresh)
            {
                gotlist = GetList(ref ftpDir);
                if (gotlist)
                {
                    if (cacheIndex == -1)
                    {
                        m_FtpCache.Add(ftpDir);
                    }
                    else
                    {
                        m_FtpCache.ReplaceCacheAt(cacheIndex, ftpDir);
                    }
                }
            }
            else
            {
                ftpDir = m_FtpCache[cacheIndex];
                gotlist = ftpDir != null;
                message = "Using cached directory listing for " + m_ConnectionStatus.CurrentDirectory;
            }
            if (gotlist)
            {
                if (ListingComplete != null)
                {
                    ListingComplete(this, new CFtpListingCompleteEventArgs(ftpDir, message));
                }
            }
            else
            {
                RaiseErrorOccuredEvent("LIST ERROR");
            }
            return gotlist;
        }

        public string GetFileCreatedTime(string RemotePath, bool Downloaded)
        {
            // There is no try here, so a missing file or a lost connection throws to the caller.
            // The time is formatted the way a listing line shows it.
            return ListTimestamp(m_Client.Get(AbsolutePath(RemotePath)).LastWriteTime);
        }

        public string GetFileCreateTime(string path)
        {
            try
            {
                // This format is one of those that CFtpLog.ParseTimeStamp accepts. A failure gives
                // "" after it is logged.
                return m_Client.GetLastWriteTime(AbsolutePath(path)).ToString("yyyy MMM dd HH:mm");
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "GetFileCreateTime in SFTP");
                return "";
            }
        }

        /// <summary>
        /// Writes a small file "-.txt" into Path and returns its modification time.
        /// </summary>
        public string GetServerTime(string Path)
        {
            // For Path "/up/" this writes "/up/-.txt". The written file's modification time comes
            // from the server's clock. On failure the method returns the string "false", not "".
            string file = AbsolutePath(Path).TrimEnd('/') + "/-.txt";
            try
            {
                m_Client.WriteAllText(file, "-");
                string result = m_Client.GetLastWriteTime(file).ToString("yyyy MMM dd HH:mm");
                m_Client.DeleteFile(file);
                return result;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "GetServerTime in SFTP");
                return "false";
            }
        }

        #endregion

        #region "Remote file management"

        public bool CreateDirectory(string Name)
        {
            m_IsBusy = true;
            // Failures are logged by Try and show only in the false result. No error event is
            // raised, and IDLE always follows.
            bool result = Try("CreateDirectory", delegate { m_Client.CreateDirectory(AbsolutePath(Name)); });
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            return result;
        }

        public bool DeleteFile(string name)
        {
            m_IsBusy = true;
            bool result = Try("DeleteFile", delegate { m_Client.DeleteFile(AbsolutePath(name)); });
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            return result;
        }

        public bool DeleteDirectory(string path)
        {
            m_IsBusy = true;
            bool result = Try("DeleteDirectory", delegate { m_Client.DeleteDirectory(AbsolutePath(path)); });
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            return result;
        }

        public bool Rename(string oldName, string newName)
        {
            m_IsBusy = true;
            // Both names go through AbsolutePath, so a bare new name renames within the current
            // directory. A successful rename refreshes the current listing, which raises
            // ListingComplete before IDLE.
            bool result = Try("Rename", delegate { m_Client.RenameFile(AbsolutePath(oldName), AbsolutePath(newName)); });
            if (result)
            {
                GetList(true);
            }
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, "");
            return result;
        }

        /// <summary>
        /// Permission is the octal mode as digits, e.g. "755".
        /// </summary>
        public bool ChangeFileAttributes(string Permission, string Path)
        {
            return Try("ChangeFileAttributes", delegate { m_Client.ChangePermissions(AbsolutePath(Path), short.Parse(Permission)); });
        }

        public bool RecursiveDeleteFolder(string fullRemotePath)
        {
            m_IsBusy = true;
            string okStateMessage = "Successfully recursive deleted directory " + fullRemotePath;
            // The recursion stops at the first failing request, and items deleted before it stay
            // deleted. The error event is raised here and the IDLE message is blanked.
            bool result = Try("RecursiveDelete", delegate { RecursivelyDeleteDirectory(AbsolutePath(fullRemotePath).TrimEnd('/')); });
            if (!result)
            {
                RaiseErrorOccuredEvent("Could not recursively delete directory " + fullRemotePath);
                okStateMessage = "";
            }
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage);
            return result;
        }

        /// <summary>
        /// Works depth first: the directory's files are deleted, then each subdirectory
        /// recursively, and the directory itself last, because SFTP only removes empty directories.
        /// The first failing request throws out of the whole recursion.
        /// </summary>
        private void RecursivelyDeleteDirectory(string Fullpath)
        {
            CFtpDirectory directory = ListDirectory(Fullpath, false);
            if (directory.Files != null)
            {
                foreach (FtpItemInfo file in directory.Files)
                {
                    SendCommand("DELE " + file.Fullpath);
                    m_Client.DeleteFile(file.Fullpath);
                }
            }
            if (directory.SubDirectories != null)
            {
                foreach (FtpItemInfo subDir in directory.SubDirectories)
                {
                    RecursivelyDeleteDirectory(subDir.Fullpath);
                }
            }
            SendCommand("RMD " + Fullpath);
            m_Client.DeleteDirectory(Fullpath);
        }

        #endregion

        #region "Transfers"

        public bool DownloadFile(string fullRemoteFilePath, string FullLocalDirectoryPath, long TotalBytes, FtpTransferAction action, ref string DownloadedFilePath)
        {
            m_IsBusy = true;
            m_IsTransferring = true;
            bool success = false;
            string okStateMessage = "Download completed successfully on " + m_FtpDetails.Host + " [" + fullRemoteFilePath + "]";
            // Example: "/a/b/f.txt" gives remoteDir "/a/b" and filename "f.txt". For "/f.txt" the
            // slash is at index 0, so remoteDir is "/".
            string remotePath = AbsolutePath(fullRemoteFilePath);
            int lastSlash = remotePath.LastIndexOf("/");
            string remoteDir = lastSlash <= 0 ? "/" : remotePath.Substring(0, lastSlash);
            string filename = remotePath.Substring(lastSlash + 1);
            try
            {
                // The snapshot is marked before any data moves, and EndTransfer marks it done only
                // on success.
                UpdateSnapShot(remoteDir, filename, false, "DownloadFile");
                string localFile = Path.Combine(FullLocalDirectoryPath, filename);
                long start = 0;
                // Resume starts from the local file's length. Rename picks a free name such as
                // f(1).txt. Overwrite keeps start at 0.
                if (action == FtpTransferAction.Resume && File.Exists(localFile))
                {
                    start = new FileInfo(localFile).Length;
                }
                else if (action == FtpTransferAction.Rename)
                {
                    localFile = CFtpLog.GetUniqueFilename(localFile);
                }
                SendCommand("RETR " + remotePath);
                using (SftpFileStream remote = m_Client.Open(remotePath, FileMode.Open, FileAccess.Read))
                using (FileStream local = new FileStream(localFile, FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read))
                {
                    // A caller that does not know the size passes 0 and gets the server's length,
                    // which Copy needs for its percentages.
                    if (TotalBytes == 0)
                    {
                        TotalBytes = remote.Length;
                    }
                    // A local file longer than the remote one cannot be a prefix of it, so the
                    // download restarts from 0.
                    if (start > remote.Length)
                    {
                        start = 0;
                    }
                    // Set before copying, so after a failure the caller still learns which local
                    // file was written to.
                    DownloadedFilePath = localFile;
                    // Truncating to start drops anything past the resume point. For Overwrite
                    // (start 0) it empties the old file that OpenOrCreate kept. Example: a
                    // 4,000-byte local copy of a 10,000-byte file resumes at offset 4,000 on both
                    // sides.
                    local.SetLength(start);
                    local.Position = start;
                    remote.Seek(start, SeekOrigin.Begin);
                    Copy(remote, local, start, TotalBytes);
                }
                success = true;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message + " " + fullRemoteFilePath, "DownloadFile in SFTP");
            }
            return EndTransfer(success, okStateMessage, "Download failed on " + m_FtpDetails.Host + " [" + fullRemoteFilePath + "]", remoteDir, filename, "DownloadFile");
        }

        public bool UploadFile(string FullLocalFilePath, string FullRemoteDirectoryPath)
        {
            m_IsBusy = true;
            m_IsTransferring = true;
            bool success = false;
            string okStateMessage = "Upload completed successfully on " + m_FtpDetails.Host + " [" + FullLocalFilePath + "]";
            // Takes the name after the last \ or /: "C:\out\a.xml" gives "a.xml".
            string filename = FullLocalFilePath.Substring(FullLocalFilePath.LastIndexOfAny(new char[] { '\\', '/' }) + 1);
            try
            {
                UpdateSnapShot(FullRemoteDirectoryPath, filename, false, "UploadFile");
                string remoteDir = AbsolutePath(FullRemoteDirectoryPath).TrimEnd('/');
                // Missing parent folders are created first, so an upload can target a directory
                // that does not exist yet.
                CreateRemotePath(remoteDir);
                string remoteFile = remoteDir + "/" + filename;
                // Data goes to name._tmp and is renamed to the real name only after the whole copy
                // has finished, so the real name never holds a partial file. A failed or aborted
                // upload leaves the ._tmp file behind.
                SendCommand("STOR " + remoteFile + "._tmp");
                using (FileStream local = new FileStream(FullLocalFilePath, FileMode.Open, FileAccess.Read, FileShare.Read))
                using (SftpFileStream remote = m_Client.Open(remoteFile + "._tmp", FileMode.Create, FileAccess.Write))
                {
                    Copy(local, remote, 0, local.Length);
                }
                SendCommand("RNFR " + remoteFile + "._tmp");
                // The third argument selects SSH.NET's POSIX rename, which replaces any existing
                // file with the target name.
                m_Client.RenameFile(remoteFile + "._tmp", remoteFile, true);
                success = true;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "UploadFile in SFTP (" + m_FtpDetails.Host + ") Filename=" + filename);
            }
            return EndTransfer(success, okStateMessage, "Upload failed on " + m_FtpDetails.Host + " [" + FullLocalFilePath + "]", FullRemoteDirectoryPath, filename, "UploadFile");
        }

        /// <summary>Marks a file in the site's snapshot temp file: before the transfer (done false) and after it.</summary>
        private void UpdateSnapShot(string remoteDir, string filename, bool done, string source)
        {
            if (!CFtpSnapShot.UpdateSnapShotTempFile(m_FtpDetails.Bookmark, remoteDir, filename, done, source, "SFTP"))
            {
                CFtpLog.LogMessageSnap("Could not update the snapshot.", source);
            }
        }

        /// <summary>Ends a transfer: the snapshot when it succeeded, else the error; then the state and the connection.</summary>
        private bool EndTransfer(bool success, string okStateMessage, string failure, string remoteDir, string filename, string source)
        {
            // On success the snapshot is marked done. On failure the error is raised and the IDLE
            // message is blanked, so only the failure text is shown.
            if (success)
            {
                UpdateSnapShot(remoteDir, filename, true, source);
            }
            else
            {
                RaiseErrorOccuredEvent(failure);
                okStateMessage = "";
            }
            m_IsTransferring = false;
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage);
            // A transfer may fail because the session dropped. Closing here raises NOTCONNECTED so
            // the caller sees it.
            if (m_Client == null || !m_Client.IsConnected)
            {
                Close();
            }
            return success;
        }

        /// <summary>
        /// Copies from input to output, raising progress each percent; Abort stops it.
        /// </summary>
        private void Copy(Stream input, Stream output, long done, long total)
        {
            byte[] buffer = new byte[32768];
            long step = 0;
            int read;
            while ((read = input.Read(buffer, 0, buffer.Length)) > 0)
            {
                output.Write(buffer, 0, read);
                done += read;
                step += read;
                // Progress fires once more than a hundredth of total has passed since the last
                // event. Example: with total 1,000,000 the threshold is 10,000 bytes, so every
                // full 32,768-byte chunk raises one, and at done 524,288 the percent is 52. done
                // starts at the resume offset, so bytes already present count toward the percent.
                // A total of 0 disables progress.
                if (step > total / 100 && total > 0)
                {
                    step = 0;
                    if (FileTransferProgressEvent != null)
                    {
                        FileTransferProgressEvent(this, new CFtpFileTransferProgressEventArgs(total, done, (int)(done * 100 / total)));
                    }
                }
                // Checked after each write. The CFtpException unwinds to the transfer's catch,
                // which reports the transfer as failed.
                if (m_FlagAbort)
                {
                    m_FlagAbort = false;
                    throw new CFtpException("User abort");
                }
            }
        }

        /// <summary>
        /// Creates each missing directory of an absolute remote path.
        /// </summary>
        private void CreateRemotePath(string remoteDir)
        {
            // Example: "/a/b" checks "/a" and then "/a/b", creating each one that is missing. "/"
            // or "" has no parts and creates nothing. Each path is built from the root, so it must
            // be absolute.
            string path = "";
            foreach (string part in remoteDir.Split(new char[] { '/' }, StringSplitOptions.RemoveEmptyEntries))
            {
                path += "/" + part;
                if (!m_Client.Exists(path))
                {
                    SendCommand("MKD " + path);
                    m_Client.CreateDirectory(path);
                }
            }
        }

        #endregion

        #region "Folder jobs"

        public bool DownloadDirectory(string FullRemoteDirectoryPath, string FullLocalDirectoryPath, string Comment, bool IsManual)
        {
            m_IsBusy = true;
            string okStateMessage = "Successfully Explored remote directory " + FullRemoteDirectoryPath;
            bool success = false;
            long TotalBytes = 0;
            try
            {
                // A numeric Comment passes straight through as a level count. Otherwise a '-' is
                // appended, which keeps it non-numeric in ExploreRemote. An empty Comment becomes
                // the local folder's name on manual runs ("C:\in\site\" gives "site-"), or just
                // "-". Any other Comment gets a local subfolder of that name to download into.
                if (!Microsoft.VisualBasic.Information.IsNumeric(Comment))
                {
                    if (Comment == "")
                    {
                        if (IsManual)
                        {
                            Comment = FullLocalDirectoryPath.TrimEnd(new char[] { '\\' });
                            Comment = Comment.Substring(Comment.LastIndexOf('\\') + 1);
                        }
                        success = ExploreRemote(FullRemoteDirectoryPath, FullLocalDirectoryPath, ref TotalBytes, Comment + '-');
                    }
                    else
                    {
                        // The path and Comment are joined without a separator, so
                        // FullLocalDirectoryPath is expected to end with a backslash.
                        if (!System.IO.Directory.Exists(FullLocalDirectoryPath + Comment))
                        {
                            System.IO.Directory.CreateDirectory(FullLocalDirectoryPath + Comment);
                        }
                        success = ExploreRemote(FullRemoteDirectoryPath, FullLocalDirectoryPath + Comment + '\\', ref TotalBytes, Comment + '-');
                    }
                }
                else
                {
                    success = ExploreRemote(FullRemoteDirectoryPath, FullLocalDirectoryPath, ref TotalBytes, Comment);
                }
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "DownloadFolder in SFTP");
            }
            return EndExplore(success, okStateMessage, "Could not explore remote directory " + FullRemoteDirectoryPath, TotalBytes);
        }

        public bool DownloadUsingLog(string FullLocalDirectoryPath, string FullRemoteDirectoryPath)
        {
            m_IsBusy = true;
            bool success = false;
            long TotalBytes = 0;
            try
            {
                if (!FullLocalDirectoryPath.EndsWith(@"\"))
                {
                    FullLocalDirectoryPath += @"\";
                }
                string remotePath = FullRemoteDirectoryPath == "" ? "/" : FullRemoteDirectoryPath;
                CFtpDirectory directory = ListDirectory(AbsolutePath(remotePath), false);
                // Only .xml files (extension in any case) whose names contain a word character
                // followed by "EC_" and a digit are queued, and with DownloadDelete instead of
                // Download.
                Regex rx = new Regex(@"\wEC_\d");
                if (directory.Files != null)
                {
                    foreach (FtpItemInfo file in directory.Files)
                    {
                        if (rx.IsMatch(file.Name) && System.IO.Path.GetExtension(file.Name).ToLower() == ".xml")
                        {
                            // TotalBytes counts every matching file, including those skipped
                            // because a local copy of the same size exists.
                            TotalBytes += file.Size;
                            if (LocalSize(FullLocalDirectoryPath + @"\" + file.Name) == file.Size)
                            {
                                continue;
                            }
                            RaiseAddFileToQueueEvent(new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, remotePath, System.IO.Path.GetFullPath(FullLocalDirectoryPath), file.Name, file.Size, CFtpAddFileToQueueEventArgs.ActionType.DownloadDelete, ""));
                        }
                    }
                }
                success = true;
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "DownloadUsingLog in SFTP");
            }
            return EndExplore(success, "Successfully Explored remote directory " + FullRemoteDirectoryPath, "Could not explore remote directory " + FullRemoteDirectoryPath, TotalBytes);
        }

        public bool UploadDirectory(string FullLocalDirectoryPath, string FullRemoteDirectoryPath)
        {
            m_IsBusy = true;
            bool success = false;
            long TotalBytes = 0;
            try
            {
                success = ExploreLocal(FullLocalDirectoryPath, FullRemoteDirectoryPath, ref TotalBytes);
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "UploadFolder in SFTP");
            }
            return EndExplore(success, "Successfully Explored local directory " + FullLocalDirectoryPath, "Could not explore local directory " + FullLocalDirectoryPath, TotalBytes);
        }

        /// <summary>
        /// Prepares only the local side. The base folder must already exist, and a Comment
        /// subfolder under it is created if missing; FullRemotePath is not touched.
        /// </summary>
        public bool ExplorePath(string FullRemotePath, string FullLocalPath, string Comment)
        {
            try
            {
                if (!System.IO.Directory.Exists(FullLocalPath))
                {
                    return false;
                }
                if (Comment != "")
                {
                    FullLocalPath = System.IO.Path.Combine(FullLocalPath, Comment);
                }
                if (!System.IO.Directory.Exists(FullLocalPath))
                {
                    System.IO.Directory.CreateDirectory(FullLocalPath);
                }
                return true;
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message + "Could't create Directory", "Explore Path in SFTP");
                return false;
            }
        }

        /// <summary>
        /// The shared end of the folder jobs. On success the byte total is appended in MB; on
        /// failure the error event is raised. Both cases end with IDLE, which clears m_IsBusy.
        /// </summary>
        private bool EndExplore(bool success, string okStateMessage, string cantStateMessage, long TotalBytes)
        {
            if (success)
            {
                // Example: 5,242,880 bytes gives " - Total 5MB", and 1,572,864 bytes gives 1.5MB.
                okStateMessage += " - Total " + Convert.ToString(Math.Round(TotalBytes / 1024.0 / 1024.0, 2)) + "MB";
            }
            else
            {
                RaiseErrorOccuredEvent(cantStateMessage);
                okStateMessage = "";
            }
            RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage);
            return success;
        }

        /// <summary>
        /// Queues every file under FullRemotePath for download, as CFtp's ExploreRemote does:
        /// a numeric Comment picks the local folder from the remote path, any other makes a
        /// local folder per remote folder.
        /// </summary>
        private bool ExploreRemote(string FullRemotePath, string FullLocalPath, ref long BytesExplored, string Comment)
        {
            // An empty path becomes "/", and FullLocalPath gets a trailing backslash so names can
            // be appended to it.
            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }
            if (!FullLocalPath.EndsWith(@"\"))
            {
                FullLocalPath += @"\";
            }
            string FolderTitle = "";
            string LocalComment = "";
            string RemoveLevel = "";
            bool numeric = Microsoft.VisualBasic.Information.IsNumeric(Comment);
            // A non-numeric Comment mirrors the remote tree: the last segment of the remote
            // folder, such as "in" for "/data/in", becomes a local folder under FullLocalPath.
            if (!numeric && FullRemotePath != "/")
            {
                FolderTitle = FullRemotePath.Substring(FullRemotePath.LastIndexOf("/") + 1);
                if (!System.IO.Directory.Exists(FullLocalPath + FolderTitle))
                {
                    System.IO.Directory.CreateDirectory(FullLocalPath + FolderTitle);
                }
            }
            CFtpDirectory directory = ListDirectory(AbsolutePath(FullRemotePath), false);
            // A numeric Comment N picks the element at index Length - 2 - N of the listed path
            // split on '/'. It picks none when the path has too few elements. That name only
            // changes where an existing local copy is looked for, not where the file is queued.
            if (numeric)
            {
                string[] Pathinfo = directory.Fullpath.Split('/');
                int level = Convert.ToInt32(Comment);
                LocalComment = (Pathinfo.Length - 2) < level ? "" : Pathinfo[Pathinfo.Length - 2 - level];
            }
            else if (Comment != "" && FolderTitle != "")
            {
                RemoveLevel = FolderTitle + '\\';
            }
            if (directory.Files != null)
            {
                foreach (FtpItemInfo file in directory.Files)
                {
                    BytesExplored += file.Size;
                    // LocalSize gives -1 for a missing file, which matches no real size, so
                    // missing files are queued and same-size ones are skipped.
                    if (LocalSize(FullLocalPath + LocalComment + RemoveLevel + @"\" + file.Name) == file.Size)
                    {
                        continue;
                    }
                    // Only queues the file; the download itself runs later in whatever handles
                    // AddFileToQueue. The remote directory is passed on as given, not made
                    // absolute.
                    RaiseAddFileToQueueEvent(new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, FullRemotePath, System.IO.Path.GetFullPath(FullLocalPath + RemoveLevel), file.Name, file.Size, CFtpAddFileToQueueEventArgs.ActionType.Download, Comment));
                }
            }
            if (directory.SubDirectories != null)
            {
                foreach (FtpItemInfo subDir in directory.SubDirectories)
                {
                    // Trimming the trailing slash lets the next level take its folder title from
                    // the last segment instead of "".
                    ExploreRemote(subDir.Fullpath.TrimEnd('/'), FullLocalPath + RemoveLevel, ref BytesExplored, Comment);
                }
            }
            return true;
        }

        /// <summary>
        /// Makes the local folder under FullRemotePath and queues its files for upload, as CFtp's
        /// ExploreLocal does.
        /// </summary>
        private bool ExploreLocal(string FullLocalPath, string FullRemotePath, ref long BytesExplored)
        {
            FullRemotePath = FullRemotePath.TrimEnd('/');
            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }
            FullLocalPath = FullLocalPath.TrimEnd('\\', '/');
            string newfolderName = FullLocalPath.Substring(FullLocalPath.LastIndexOfAny(new char[] { '\\', '/' }) + 1);
            FullRemotePath = FullRemotePath.TrimEnd('/') + "/" + newfolderName + "/";
            string absolute = AbsolutePath(FullRemotePath).TrimEnd('/');
            if (!m_Client.Exists(absolute))
            {
                SendCommand("MKD " + absolute);
                m_Client.CreateDirectory(absolute);
            }
            foreach (string file in System.IO.Directory.GetFiles(FullLocalPath))
            {
                long size = LocalSize(file);
                BytesExplored += size;
                // Files are only queued for upload. Subfolders are handled after all files of this
                // folder.
                RaiseAddFileToQueueEvent(new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, FullRemotePath, FullLocalPath + @"\", System.IO.Path.GetFileName(file), size, CFtpAddFileToQueueEventArgs.ActionType.Upload, ""));
            }
            foreach (string dir in System.IO.Directory.GetDirectories(FullLocalPath))
            {
                ExploreLocal(dir, FullRemotePath, ref BytesExplored);
            }
            return true;
        }

        /// <summary>
        /// -1 means the file is missing or unreadable; callers compare the result with a remote
        /// size.
        /// </summary>
        private static long LocalSize(string path)
        {
            try
            {
                return System.IO.File.Exists(path) ? new FileInfo(path).Length : -1;
            }
            catch
            {
                return -1;
            }
        }

        #endregion

        #region "Helpers"

        private bool ProcessCWD(string path)
        {
            try
            {
                SendCommand("CWD " + path);
                // On failure CurrentDirectory is left as it was. On success it takes the client's
                // working directory, so later relative paths build on the server's form of the
                // path.
                m_Client.ChangeDirectory(AbsolutePath(path));
                m_ConnectionStatus.CurrentDirectory = m_Client.WorkingDirectory;
                return true;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "ChangeDirectory in SFTP");
                return false;
            }
        }

        /// <summary>
        /// SSH.NET's Open needs an absolute path; a relative one is taken from the current directory.
        /// </summary>
        private string AbsolutePath(string path)
        {
            // Examples with current "/home/u": "docs" gives "/home/u/docs" and ".." gives "/home".
            // With current "/home", ".." finds the slash at index 0 and gives "/". Other relative
            // forms are joined as they are.
            if (path.StartsWith("/"))
            {
                return path;
            }
            string current = m_ConnectionStatus.CurrentDirectory;
            if (path == "..")
            {
                int slash = current.TrimEnd('/').LastIndexOf('/');
                return slash <= 0 ? "/" : current.Substring(0, slash);
            }
            return current.TrimEnd('/') + "/" + path;
        }

        /// <summary>
        /// Lists a remote directory into a CFtpDirectory, one "ls -l" style line per entry.
        /// </summary>
        private CFtpDirectory ListDirectory(string path, bool Downloaded)
        {
            SendCommand("LIST " + path);
            Queue lines = new Queue();
            // Each entry becomes a line such as "drwxr-xr-x 1 1000 1000 4096 Dec 15 19:11 name",
            // built from the SSH.NET attributes. The directory test comes before the link test.
            foreach (ISftpFile file in m_Client.ListDirectory(path))
            {
                string type = file.IsDirectory ? "d" : (file.IsSymbolicLink ? "l" : "-");
                string permission =
                    (file.OwnerCanRead ? "r" : "-") + (file.OwnerCanWrite ? "w" : "-") + (file.OwnerCanExecute ? "x" : "-") +
                    (file.GroupCanRead ? "r" : "-") + (file.GroupCanWrite ? "w" : "-") + (file.GroupCanExecute ? "x" : "-") +
                    (file.OthersCanRead ? "r" : "-") + (file.OthersCanWrite ? "w" : "-") + (file.OthersCanExecute ? "x" : "-");
                // Owner and group are the numeric ids, and the link count is always 1.
                lines.Enqueue(type + permission + " 1 " + file.UserId + " " + file.GroupId + " " + file.Length + " " +
                    ListTimestamp(file.LastWriteTime) + " " + file.Name);
            }
            return new CFtpDirectory(path, lines, Downloaded);
        }

        /// <summary>
        /// A timestamp as LIST shows it: "Dec 15 19:11" in the last six months, else "Dec 15  2025".
        /// </summary>
        private static string ListTimestamp(DateTime time)
        {
            // The window counts both ways, so a time up to 180 days in the future also shows a
            // clock time. The two spaces before the year match the width of the HH:mm form.
            // InvariantCulture keeps English month names for ParseTimeStamp.
            if (Math.Abs((DateTime.Now - time).TotalDays) < 180)
            {
                return time.ToString("MMM dd HH:mm", CultureInfo.InvariantCulture);
            }
            return time.ToString("MMM dd  yyyy", CultureInfo.InvariantCulture);
        }

        /// <summary>
        /// Runs action, logs any exception under source plus " in SFTP", and turns it into false.
        /// Callers decide whether to raise an error event.
        /// </summary>
        private bool Try(string source, Action action)
        {
            try
            {
                action();
                return true;
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, source + " in SFTP");
                return false;
            }
        }

        /// <summary>
        /// Reports the SFTP request in the FTP command words the command log shows.
        /// </summary>
        private void SendCommand(string command)
        {
            // Only reports the request; nothing is sent to the server, and callers issue the
            // matching SSH.NET request themselves.
            if (CommandSent != null)
            {
                CommandSent(this, new CFtpCommandEventargs(command));
            }
        }

        private void RaiseStateChangedEvent(CFtpStateChangedEventArgs.StateConstants state, string message)
        {
            // This is the only place m_IsBusy is cleared, so every operation that sets it must end
            // by raising IDLE.
            if (state == CFtpStateChangedEventArgs.StateConstants.IDLE)
            {
                m_IsBusy = false;
            }
            if (StateChanged != null)
            {
                StateChanged(this, new CFtpStateChangedEventArgs(state, message));
            }
        }

        private void RaiseErrorOccuredEvent(string message)
        {
            if (ErrorOccured != null)
            {
                ErrorOccured(this, new CFtpErrorOccuredEventArgs(message));
            }
        }

        private void RaiseAddFileToQueueEvent(CFtpAddFileToQueueEventArgs e)
        {
            if (AddFileToQueue != null)
            {
                AddFileToQueue(this, e);
            }
        }

        #endregion
    }
}
