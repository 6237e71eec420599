/*
 * Runs an FTP client session over one control connection. Connect resolves the host, either
 * directly or through a proxy, logs in with USER and PASS, and probes the server for resume
 * support, system type and home directory. Every command goes through SendCommand, which writes
 * the line and reads the reply into the shared m_LastResponse; each Process helper then compares
 * that reply code with the code it expects. Public operations set m_IsBusy and finish by raising
 * an IDLE StateChanged event, which clears the flag. File transfers copy data over a passive or
 * active data stream, while the directory methods only walk trees and raise AddFileToQueue for
 * each file.
 */
using System;
using System.Collections;

using System.Text.RegularExpressions;
using System.Net;
using System.Net.Sockets;
using System.IO;
using System.Threading;

using CFtpLibrary2.Core;
using CFtpLibrary2.Common;

namespace CFtpLibrary2.Ftp
{
    /// <summary>
    /// This is the CFtp class that supports ftp operation for local client.
    /// </summary>
    public class CFtp : IFtp
    {
        #region "Private section"

        /// <summary>
        /// Site settings read throughout the class: host, port, user name, password, the bookmark
        /// name used as a registry and snapshot key, proxy details and transfer mode.
        /// </summary>
        private CFtpDetails m_FtpDetails;
        /// <summary>
        /// Session state shared by every method: IsConnected, the resolved IP address, the current
        /// and home directory, resume support and the server's system text. ProcessPWD rewrites
        /// CurrentDirectory after each successful CWD or CDUP, and the listing cache is keyed by
        /// that value.
        /// </summary>
        private CFtpConnectionStatus m_ConnectionStatus;

        /// <summary>
        /// Only ConnectionTimeout is read here. It is in seconds and is multiplied by 1000 for the
        /// socket's send and receive timeouts.
        /// </summary>
        private CFtpConnectionSettings m_ConnectionSettings;
        /// <summary>
        /// Control connection. Each Connect creates a new one, and Close sets the field to null, so
        /// a command sent after Close fails inside SendCommand's catch and closes again.
        /// </summary>
        private CFtpTcpClient m_SckConnection;

        /// <summary>
        /// Data stream used only by the listing methods; the transfer methods keep their own local
        /// stream. It is reset to null after each listing.
        /// </summary>
        private CFtpDataStream m_FtpDataStream;
        /// <summary>
        /// Reply to the most recent command, replaced by every SendCommand, including those sent
        /// internally by helpers. Failure paths throw Responses.Peek(), the first reply line, as
        /// their exception message.
        /// </summary>
        private CFtpResponse m_LastResponse;

        /// <summary>
        /// Cache of directory listings keyed by remote path. GetList(bool) reads and fills it,
        /// Rename updates an entry in place, and RemoveCache drops one.
        /// </summary>
        private CFtpCache m_FtpCache;

        /// <summary>
        /// Set at the start of the file transfer methods and exposed through IsTransferring.
        /// </summary>
        private bool m_IsTransferring = false;

        #endregion

        #region "Internal members"

        /// <summary>
        /// Busy flag. Public operations set it, and RaiseStateChangedEvent clears it when IDLE is
        /// raised. GetServerResponse saves it and restores it around each reply. Abort acts only
        /// while the flag is set, and Disconnect sends QUIT only while it is clear.
        /// </summary>
        internal bool m_IsBusy = false;

        #endregion

        #region "Events"

        /// <summary>
        /// Handlers of all these events run synchronously on the thread that performs the
        /// operation, so a slow handler delays the FTP exchange itself.
        /// </summary>
        public event StateChangedEventHandler StateChanged;
        public event ErrorOccuredEventHandler ErrorOccured;
        public event ResponseReceivedEventHandler ResponseReceived;
        public event CommandSentEventHandler CommandSent;
        public event ListingCompleteEventHandler ListingComplete;
        public event FileTransferProgressEventEventHandler FileTransferProgressEvent;
        /// <summary>
        /// This event is how the explore methods hand out work: each raise carries one file to
        /// download or upload, and the handler performs the transfer.
        /// </summary>
        public event AddFileToQueueEventHandler AddFileToQueue;

        #endregion

        #region "Properties"

        /// <summary>
        /// The reply to the last command. It changes after every command, so read it right after
        /// the operation of interest.
        /// </summary>
        public CFtpResponse LastResponse
        {
            get { return m_LastResponse; }
        }

        /// <summary>
        /// The setter casts to CFtpDetails, so assigning any other IFtpDetails implementation
        /// throws InvalidCastException.
        /// </summary>
        public IFtpDetails FtpDetails
        {
            get { return m_FtpDetails; }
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

        /// <summary>
        /// Reflects the status flag, not the socket. Close clears it, and so does any failed
        /// DownloadFile or UploadFile.
        /// </summary>
        public bool IsConnected
        {
            get { return ConnectionStatus.IsConnected; }
        }

        /// <summary>
        /// The setter changes the same flag that decides whether Abort sends ABOR and whether
        /// Disconnect sends QUIT.
        /// </summary>
        public bool IsBusy
        {
            get
            {
                return m_IsBusy;
            }
            set { m_IsBusy = value; }
        }

        public bool IsTransferring
        {
            get { return m_IsTransferring; }
        }
        #endregion

        #region "Variables"

        /// <summary>
        /// Set by Abort and checked by the transfer and listing loops after each block or line. The
        /// loop that sees it clears it, closes its data stream and throws a "User abort" exception.
        /// Connect also clears it.
        /// </summary>
        private bool m_FlagAbort = false;

        #endregion

        #region "Member functions"

        //'// Create new object
        public CFtp()
        {
            // All helper objects exist from construction, so properties can be read before
            // Connect. The socket and data stream stay null until Connect and the first transfer.
            m_FtpDetails = new CFtpDetails();
            m_ConnectionStatus = new CFtpConnectionStatus();

            m_ConnectionSettings = new CFtpConnectionSettings();

            m_FtpCache = new CFtpCache();
        }

        //'// Destructor
        ~CFtp()
        {
            // Runs on the finalizer thread. If the session is still marked connected, Close shuts
            // the socket and raises NOTCONNECTED from that thread.
            if (m_ConnectionStatus.IsConnected)
            {
                Close();
            }

            m_FtpDetails = null;
            m_ConnectionStatus = null;
            m_LastResponse = null;

            m_FtpDataStream = null;
            m_SckConnection = null;
        }

        public void Abort()
        {
            // ABOR goes out on the control connection right away, but the running loop notices
            // m_FlagAbort only after its current read or write returns. SendCommand also reads the
            // reply to ABOR into m_LastResponse.
            if (m_IsBusy)
            {
                m_FlagAbort = true;
                SendCommand("ABOR", false);
            }
        }

        /// <summary>
        /// Returns true only when the login reached the logged-in reply and the server information
        /// was gathered.
        /// </summary>
        public bool Connect()
        {
            bool result = false;

            // An existing session is ended with QUIT first, so calling Connect again reconnects
            // cleanly.
            if (m_ConnectionStatus.IsConnected)
            {
                Disconnect();
            }

            m_FlagAbort = false;
            m_SckConnection = new CFtpTcpClient();
            // Example: a ConnectionTimeout of 30 gives 30000 ms for both the receive and the send
            // timeout.
            m_SckConnection.ReceiveTimeout = (m_ConnectionSettings.ConnectionTimeout * 1000);
            m_SckConnection.SendTimeout = (m_ConnectionSettings.ConnectionTimeout * 1000);

            // The proxy path resolves and connects to the proxy host instead and puts the target
            // host into the USER command.
            if (m_FtpDetails.Proxy.IsProxyConnection)
            {
                result = ProxyServerConnection();
            }
            else
            {
                result = DirectConnect();
            }

            //'// Some errors (server full, etc) keep socket connected but indicate to close it
            if (m_ConnectionStatus.IsConnected && (result == false))
            {
                Disconnect();
            }

            // The final flag always mirrors the result, whatever the connect helpers set along the
            // way.
            m_ConnectionStatus.IsConnected = result;

            //'// Return false if connection failed
            return result;
        }

        public void Disconnect()
        {
            // '// Disconnect only when no operation is done
            try
            {
                // QUIT is skipped while an operation is busy, so it does not interleave with that
                // command's replies. Close runs either way, and any exception is swallowed so this
                // can be called in any state.
                if (((m_IsBusy == false) && (m_ConnectionStatus.IsConnected)))
                {
                    SendCommand("QUIT", true);
                }

                Close();
            }
            catch
            {
            }
        }

        public void RefreshCurrentDirectory()
        {
            // ForceRefresh makes GetList send LIST and replace the cached listing. IDLE is raised
            // only when the listing succeeds.
            m_IsBusy = true;
            if (GetList(true))
            {
                RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));
            }
        }

        public bool CreateDirectory(string Name)
        {
            m_IsBusy = true;
            bool result = false;

            // ProcessMKD treats the PWD success code as success. IDLE is raised whatever the
            // outcome, which clears the busy flag.
            if (ProcessMKD(Name))
            {
                result = true;
            }
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));

            return result;
        }

        public bool DeleteFile(string name)
        {
            m_IsBusy = true;
            // DELE takes the name as given, relative to the server's current directory unless it
            // is an absolute path.
            bool result = ProcessDELE(name);
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));
            return result;
        }

        public bool DeleteDirectory(string name)
        {
            m_IsBusy = true;
            // RMD also takes the name relative to the current directory. The server normally
            // refuses to remove a directory that is not empty; RecursiveDeleteFolder handles that
            // case.
            bool result = ProcessRMD(name);
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));
            return result;
        }

        //'// Change file attributes
        public bool ChangeFileAttributes(string Permission, string Path)
        {
            // Only CFtpException is caught and logged. Other exceptions reach the caller, and the
            // busy flag is not changed here.
            try
            {
                return ProcessAttribute(Permission, Path);
            }
            catch (CFtpException ex)
            {
                CFtpLog.LogMessage(ex.Message, "ChangeFileAttributes in FTP");
                return false;
            }
        }

        /// <summary>
        /// Gets the server time by uploading a small file into a writable directory and reading its modification time.
        /// The directory that worked is remembered in the registry under CFTP\[Bookmarkname]\PATH
        /// </summary>
        /// <param name="FullRemotePath"></param>
        /// <returns></returns>
        public string GetServerTime(string FullRemotePath)
        {
            FtpItemInfo ftpItem;
            CFtpDirectory directory = null;
            string FileCreatedTime = "";
            string lookupPath = "";

            // Try straight away to lookup communication regpath
            if (FullRemotePath == "/")
            {
                // The bookmark's saved PATH, or "/" by default, is tried first. A probe file
                // "-.txt" is uploaded there, its MDTM time is read, and the file is deleted before
                // the result is checked.
                lookupPath = CRegistry.GetSetting("CFTP", m_FtpDetails.Bookmark, "PATH", "/");

                if (this.UploadFileTime(lookupPath))
                {
                    FileCreatedTime = GetFileCreateTime(lookupPath + "-.txt");

                    // The probe file is deleted whether or not its time could be read, so a failed
                    // attempt leaves no file behind.
                    this.ProcessDELE(lookupPath + "-.txt");

                    if (FileCreatedTime != "")
                    {
                        CRegistry.SaveSetting("CFTP", m_FtpDetails.Bookmark, "PATH", lookupPath);

                        return FileCreatedTime;
                    }
                }
            }

            // Example: "/pub/" becomes "/pub". A bare "/" is trimmed to "" and set back to "/"
            // just below.
            if (FullRemotePath.EndsWith("/"))
            {
                FullRemotePath = FullRemotePath.TrimEnd(new char[] { '/' });
            }

            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }

            // Failure is reported as the string "false", not as an empty string. Callers,
            // including the recursive call below, compare with that text.
            if (this.ChangeDirectory(FullRemotePath, false) == false)
            {
                return "false";
            }


            // This lists the directory that ChangeDirectory just entered, through the uncached
            // listing path.
            if (this.GetList(ref directory) == false)
            {
                return "false";
            }

            if (directory.SubDirectories != null)
            {
                // First pass: each immediate subdirectory is tried as a writable target. The first
                // one whose probe gives a time is saved as the new PATH and ends the search.
                for (int i = 0; (i <= (directory.SubDirectories.Length - 1)); i++)
                {
                    ftpItem = ((FtpItemInfo)(directory.SubDirectories.GetValue(i)));
                    if (this.UploadFileTime(ftpItem.Fullpath))
                    {
                        FileCreatedTime = GetFileCreateTime(ftpItem.Fullpath + "-.txt");

                        this.ProcessDELE(ftpItem.Fullpath + "-.txt");

                        if (FileCreatedTime != "")
                        {
                            CRegistry.SaveSetting("CFTP", m_FtpDetails.Bookmark, "PATH", ftpItem.Fullpath);

                            return FileCreatedTime;
                        }
                    }
                }

                // Second go though subdirectories that may have been skipped
                for (int i = 0; (i <= (directory.SubDirectories.Length - 1)); i++)
                {
                    ftpItem = ((FtpItemInfo)(directory.SubDirectories.GetValue(i)));
                    lookupPath = GetServerTime(ftpItem.Fullpath);

                    if (lookupPath != "false")
                    {
                        return lookupPath;
                    }
                }
            }

            return "false";
        }

        //'// Recursively delete directory and all files and subdirectories in it
        public bool RecursiveDeleteFolder(string fullRemotePath)
        {
            bool result = false;
            m_IsBusy = true;
            string okStateMessage = ("Successfully recursive deleted directory " + fullRemotePath);
            string cantStateMessage = ("Could not recursively delete directory " + fullRemotePath);

            bool success = false;
            try
            {
                // RecursivelyDeleteDirectory reports failure by throwing, so success stays false
                // whenever any DELE, RMD, CWD or LIST in the tree fails.
                success = RecursivelyDeleteDirectory(fullRemotePath);
            }
            catch (CFtpException ce)
            {
                CFtpLog.LogMessage(ce.Message, "RecursiveDelete");
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "RecursiveDelete");
            }
            finally
            {
                // The recursion leaves the server in some parent directory, so the session is put
                // back in the home directory even after an exception.
                GetBackToRootDirectory();
            }

            // On failure, ErrorOccured is raised with the directory name, and IDLE follows with an
            // empty message. IDLE is raised on both paths.
            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                result = true;
            }

            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            return result;

        }

        //'// Download file
        public bool DownloadFile(string fullRemoteFilePath, string FullLocalDirectoryPath, long TotalBytes, FtpTransferAction action, ref string DownloadedFilePath)
        {
            // The step variable below records the last stage reached. It is appended to every log
            // message, so a logged failure shows where the download stopped.
            m_IsBusy = true;
            m_IsTransferring = true;
            bool result = false;
            bool success = false;
            string cantStateMessage = ("Download failed on " + FtpDetails.Host + " [" + fullRemoteFilePath + "]");
            string okStateMessage = ("Download completed successfully on " + FtpDetails.Host + " [" + fullRemoteFilePath + "]");
            string snapWarning = "Could not update the snapshot.";

            System.IO.Stream s = null;
            CFtpDataStream ds = null;

            long TotalStepSize;
            long StepSize;
            int BufferSize = 0;

            byte[] Arr = null;
            int BytesRead;
            long TotalBytesRead;
            int Percent;

            int sOffset = 0;

            int lastSlash;
            string localFilename = "";
            string filename = "";
            string remotepath = "";
            int step = 0;

            ds = null;
            try
            {
                step = 1;
                // The local directory must end in a backslash because the file name is appended to
                // it directly.
                if (!(FullLocalDirectoryPath.EndsWith("\\")))
                {
                    FullLocalDirectoryPath += "\\";
                }

                step = 2;
                // Example: "/pub/a.txt" gives lastSlash 4, remotepath "/pub" and filename "a.txt".
                // Both "a.txt" (index -1) and "/a.txt" (index 0) give remotepath "/".
                lastSlash = fullRemoteFilePath.LastIndexOf("/");
                if (lastSlash <= 0)
                {
                    remotepath = "/";
                }
                else
                {
                    remotepath = fullRemoteFilePath.Substring(0, lastSlash);

                    if (!(FullLocalDirectoryPath.EndsWith("\\")))
                    {
                        FullLocalDirectoryPath = (FullLocalDirectoryPath + '\\');
                    }
                }

                step = 3;
                filename = fullRemoteFilePath.Substring((lastSlash + 1));
                // Rejects an empty name, "." and "..", and any name holding a character that is
                // invalid in local file names, path separators included, because the name is
                // appended to the local directory.
                if (!IsPlainFileName(filename))
                {
                    throw new CFtpException("Invalid file name [" + filename + "]");
                }

                step = 4;
                // The snapshot temp entry is updated with false before the transfer and with true
                // only after success. A failed update is only logged and does not stop the
                // download.
                if (!(CFtpSnapShot.UpdateSnapShotTempFile(m_FtpDetails.Bookmark, remotepath, filename, false, "DownloadFile", "FTP")))
                {
                    CFtpLog.LogMessageSnap(snapWarning, "DownloadFile");
                }

                step = 5;
                // The remote directory is entered first, so SIZE and RETR can use the bare file
                // name.
                if (!(ProcessCWD(remotepath)))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                step = 6;
                // The data stream object is created here, before TYPE and RETR, but Open is called
                // only after RETR has been accepted.
                ds = GetDataStream();

                step = 7;
                if (!(ProcessTYPE('I')))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                step = 8;
                // When the caller passes 0, SIZE is asked. GetFileSize also returns 0 when the
                // reply is not 213, and then the size parsed from the RETR reply is used below.
                if (TotalBytes == 0)
                {
                    //'// Set transfer size if not passed
                    TotalBytes = GetFileSize(filename);
                }

                step = 9;
                localFilename = filename;

                long LocalStartFile = 0;
                long BytesToTransfer = 0;

                //'// Handle file transfer action
                switch (action)
                {
                    case FtpTransferAction.Resume:
                        //'// APPEND existing file

                        if (System.IO.File.Exists((FullLocalDirectoryPath + localFilename)))
                        {
                            //'// Get existing file length
                            s = new FileStream((FullLocalDirectoryPath + localFilename), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read);
                            LocalStartFile = s.Length;
                            s.Close();
                        }
                        break;
                    case FtpTransferAction.Rename:
                        //'// Creata a new name
                        string UniqueFilename = CFtpLog.GetUniqueFilename((FullLocalDirectoryPath + localFilename));
                        localFilename = System.IO.Path.GetFileName(UniqueFilename);

                        LocalStartFile = 0;

                        break;
                    case FtpTransferAction.Overwrite:
                        //'// Overwrite file, system default
                        LocalStartFile = 0;
                        break;
                }

                // Without server resume support every download restarts from byte 0, even when
                // Resume was requested.
                if (!ConnectionStatus.IsResumeSupported)
                {
                    LocalStartFile = 0;
                }

                // REST is always sent, with 0 when not resuming, so any earlier offset is cleared.
                // Its result is not checked.
                ProcessREST(LocalStartFile, false);

                // Besides starting the transfer, ProcessRETR tries to read the file size from the
                // reply text into BytesToTransfer.
                if (!(ProcessRETR(filename, ref BytesToTransfer)))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                if (TotalBytes == 0)
                {
                    //'// Set transfer size if not passed
                    TotalBytes = BytesToTransfer;
                }

                step = 10;
                // One step is 1% of the total. Example: 1,000,000 bytes gives 10,000, so progress
                // fires about every 10 KB. Below 100 bytes the step is 0 and progress fires on
                // every block.
                TotalStepSize = (TotalBytes / 100);
                step = 11;
                StepSize = 0;
                DownloadedFilePath = (FullLocalDirectoryPath + localFilename);

                step = 12;
                // OpenOrCreate keeps the existing content. The SetLength call below then cuts the
                // file to the resume offset, so an Overwrite of an older 5000-byte file starts
                // from an empty file.
                s = new FileStream((FullLocalDirectoryPath + localFilename), FileMode.OpenOrCreate, FileAccess.ReadWrite, FileShare.Read);

                //'// Open stream
                step = 14;
                ds.Open();

                //'// Prepare local file
                step = 15;
                s.SetLength(LocalStartFile);
                step = 16;
                s.Position = LocalStartFile;
                step = 17;
                // The count starts at the offset, so percentages cover the whole file. Example:
                // resuming at 400 of 1000 bytes, a first 100-byte block reports 50%.
                TotalBytesRead = LocalStartFile;

                step = 18;
                BufferSize = 8192;
                Arr = new byte[BufferSize];


                //'// Read from datastream
                step = 20;
                // The data stream returns 0 once the server has closed the data connection, which
                // ends the loop.
                BytesRead = ds.Read(ref Arr, ref sOffset, ref BufferSize);

                step = 21;
                while (BytesRead != 0)
                {
                    step = 22;
                    //'// Got packet, count data
                    TotalBytesRead += BytesRead;
                    StepSize += BytesRead;

                    step = 23;
                    //'// Update progress each %
                    if (StepSize > TotalStepSize)
                    {
                        try
                        {
                            // Example: 300 of 1200 bytes gives 25. If TotalBytes is still 0 the
                            // division gives infinity or NaN, Convert.ToInt32 throws, and the
                            // catch skips that progress event.
                            Percent = Convert.ToInt32(((Convert.ToDouble(TotalBytesRead) / Convert.ToDouble(TotalBytes)) * 100));
                            RaiseFileTransferProgressEvent(this, new CFtpFileTransferProgressEventArgs(TotalBytes, TotalBytesRead, Percent));
                        }
                        catch
                        {
                            // Do nothing, progress doenst need to be updated anyway
                        }
                        StepSize = 0;
                    }

                    //'// Add packet to the stream
                    s.Write(Arr, 0, BytesRead);

                    //'// Read from datastream
                    try
                    {
                        BytesRead = ds.Read(ref Arr, ref sOffset, ref BufferSize);
                    }
                    catch (Exception E)
                    {
                        CFtpLog.LogMessage((E.Message + E.Source + step), "Download File Reading");
                        throw;
                    }

                    // The abort flag is checked after each block. Closing the data stream before
                    // throwing releases the data connection.
                    if (m_FlagAbort)
                    {
                        m_FlagAbort = false;
                        ds.Close();
                        throw new CFtpException("User abort");
                    }
                    step = 24;
                }

                //'// Close datastream
                ds.Close();

                // After the data connection closes, the last reply may still be the opening one
                // from RETR. TestTransferResult then reads the next reply and throws unless it
                // confirms completion.
                TestTransferResult();

                success = true;

            }
            catch (CFtpException E)
            {
                CFtpLog.LogMessage((E.Message + E.Source + localFilename + step), "DownloadFile CFTP Exception");
            }
            catch (SystemException E)
            {
                CFtpLog.LogMessage((E.Message + E.Source + localFilename + step), "DownloadFile SystemException");
            }
            catch (Exception E)
            {
                CFtpLog.LogMessage((E.Message + E.Source + localFilename + step), "DownloadFile Exception");
            }
            finally
            {
                if (ds != null)
                {
                    ds = null;
                }
                if (s != null)
                {
                    // The local file is closed on every path, including aborts and failed
                    // commands.
                    s.Close();
                }
                // The session is put back in the home directory whatever happened, so later
                // relative commands start from a known place.
                GetBackToRootDirectory();
            }

            //'// Either go to idle or disconnect
            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                // The snapshot is marked complete only after the file is confirmed; a failed
                // update is only logged.
                if (!(CFtpSnapShot.UpdateSnapShotTempFile(m_FtpDetails.Bookmark, remotepath, filename, true, "DownloadFile", "FTP")))
                {
                    CFtpLog.LogMessageSnap(snapWarning, "DownloadFile");
                }

                result = true;
            }

            m_IsTransferring = false;
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            // Any failure, including a local file error or a rejected name, clears IsConnected, so
            // the caller sees the session as lost and must Connect again.
            if (!(result))
            {
                m_ConnectionStatus.IsConnected = false;
            }

            return result;
        }

        public bool Rename(string oldName, string newName)
        {
            m_IsBusy = true;
            bool result = false;
            //'// Send rename command
            if (ProcessRENAME(oldName, newName))
            {
                //'// Get list after change & upddate cache
                GetList(true);

                string OldPath = (m_ConnectionStatus.CurrentDirectory + "/" + oldName);
                string NewPath = (m_ConnectionStatus.CurrentDirectory + "/" + newName);

                // A cached listing of a renamed subdirectory is kept under its new path. Example:
                // in "/pub", renaming "old" to "new" moves the cache entry "/pub/old" to
                // "/pub/new".
                int i = m_FtpCache.FindCacheIndex(OldPath);
                if (!(i == -1))
                {
                    m_FtpCache[i].Fullpath = NewPath;
                    m_FtpCache[i].Name = newName;
                }
                result = true;
            }
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));

            return result;
        }

        //'// Change current directory
        public bool ChangeDirectory(string FullRemoteDirectoryPath, bool AfterCompleteGotoIdleState)
        {
            m_IsBusy = true;
            bool result = ProcessCWD(FullRemoteDirectoryPath);

            // Passing false keeps the busy flag set, so compound operations such as GetServerTime
            // can chain directory changes without looking idle in between.
            if (AfterCompleteGotoIdleState)
            {
                RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, ""));
            }

            return result;
        }

        //'// Upload file to current remote directory
        public bool UploadFile(string FullLocalFilePath, string FullRemoteDirectoryPath)
        {
            m_IsBusy = true;
            m_IsTransferring = true;
            bool result = false;
            bool success = false;
            string cantStateMessage = ("Upload failed on " + FtpDetails.Host + " [" + FullLocalFilePath + "]");
            string okStateMessage = ("Upload completed successfully on " + FtpDetails.Host + " [" + FullLocalFilePath + "]");

            string snapWarning = "Could not update the snapshot.";

            System.IO.Stream oFile = null;
            CFtpDataStream ds = null;

            long TotalBytes = 0;
            long TotalStepSize = 0;
            long StepSize = 0;

            long TransferedBytes = 0;

            int BytesRead;
            byte[] Arr = null;
            int BufferSize;

            int Percent;

            int sOffset = 0;

            int lastSlash;
            string filename = "";

            try
            {

                // The file name is taken after the last backslash or slash. Example:
                // "C:\\out\\a.txt" gives "a.txt", and a path without separators is used whole.
                lastSlash = FullLocalFilePath.LastIndexOfAny(new char[] { '\\', '/' });
                filename = FullLocalFilePath.Substring((lastSlash + 1));


                if (!(CFtpSnapShot.UpdateSnapShotTempFile(m_FtpDetails.Bookmark, FullRemoteDirectoryPath, filename, false, "UploadFile", "FTP")))
                {
                    CFtpLog.LogMessageSnap(snapWarning, "Uploadfile");
                }

                // Each LogMessageSnap call below writes a trace marker naming the step that
                // follows it.
                CFtpLog.LogMessageSnap("ProcessCWD(FullRemoteDirectoryPath) == false ", "Uploadfile-1");
                // If the target directory cannot be entered, it is built level by level from the
                // home directory. If the target is the home directory itself, the failure is
                // thrown instead.
                if (!(ProcessCWD(FullRemoteDirectoryPath)))
                {
                    CFtpLog.LogMessageSnap("m_ConnectionStatus.HomeDirectory != FullRemoteDirectoryPath ", "Uploadfile-2");
                    if (!(m_ConnectionStatus.HomeDirectory == FullRemoteDirectoryPath))
                    {
                        CFtpLog.LogMessageSnap("ProcessCWD(m_ConnectionStatus.HomeDirectory)==true", "Uploadfile-3");
                        if (ProcessCWD(m_ConnectionStatus.HomeDirectory))
                        {
                            string tmpremotepath = "";
                            CFtpLog.LogMessageSnap("tmpremotepath=m_ConnectionStatus.HomeDirectory;", "Uploadfile-4");
                            tmpremotepath = m_ConnectionStatus.HomeDirectory;


                            string[] PathParts;
                            CFtpLog.LogMessageSnap("tmpremotepath == '/'", "Uploadfile-5");
                            // Example: with home "/" and target "/a/b", Substring(1) gives "a/b"
                            // and the parts "a" and "b". With home "/home/u" and target
                            // "/home/u/x/y", Replace gives "/x/y" and the parts "", "x" and "y".
                            if (tmpremotepath == "/")
                            {
                                CFtpLog.LogMessageSnap("Arr=FullRemoteDirectoryPath.Substring(1).Split('/');", "Uploadfile-6");
                                PathParts = FullRemoteDirectoryPath.Substring(1).Split('/');
                            }
                            else
                            {
                                CFtpLog.LogMessageSnap("Arr=FullRemoteDirectoryPath.Replace(tmpremotepath,'').Split('/');", "Uploadfile-7");
                                PathParts = FullRemoteDirectoryPath.Replace(tmpremotepath, "").Split('/');
                            }

                            CFtpLog.LogMessageSnap("lock(m_object)", "Uploadfile-8");
                            // m_object is static, so only one CFtp instance in the process runs
                            // this directory-building loop at a time.
                            lock (m_object)
                            {
                                CFtpLog.LogMessageSnap("for(i=0;i<Arr.Length;i++)", "Uploadfile-9");
                                for (int i = 0; i < PathParts.Length; i++)
                                {
                                    CFtpLog.LogMessageSnap("tmpremotepath=tmpremotepath + Arr[i] + '/';", "Uploadfile-10");
                                    // Example: from home "/home/u" with the parts "", "x" and "y",
                                    // the loop visits "/home/u/", then "/home/u/x/", then
                                    // "/home/u/x/y/". The empty first part simply re-enters the
                                    // home directory.
                                    tmpremotepath = tmpremotepath + PathParts[i] + '/';

                                    CFtpLog.LogMessageSnap("ProcessCWD(tmpremotepath)==false", "Uploadfile-11");
                                    // Each level is entered if it exists. Otherwise it is created
                                    // with MKD and then entered. Failure of either step throws and
                                    // ends the upload.
                                    if (ProcessCWD(tmpremotepath) == false)
                                    {
                                        CFtpLog.LogMessageSnap("ProcessMKD(tmpremotepath)==false", "Uploadfile-12");
                                        if (ProcessMKD(tmpremotepath) == false)
                                        {
                                            CFtpLog.LogMessageSnap("throw new CFtpException(Directory creation error in Uploading File() tmpremotepath =   + tmpremotepath);", "Uploadfile-13");
                                            throw new CFtpException("Directory creation error in Uploading File() tmpremotepath =  " + tmpremotepath);
                                        }
                                        CFtpLog.LogMessageSnap("ProcessCWD(tmpremotepath)==false", "Uploadfile-14");
                                        if (ProcessCWD(tmpremotepath) == false)
                                        {
                                            CFtpLog.LogMessageSnap("throw new CFtpException(((string)(LastResponse.Responses.Peek())));", "Uploadfile-15");
                                            throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                                        }
                                    }

                                }
                            }


                            CFtpLog.LogMessageSnap("FullRemoteDirectoryPath.TrimEnd('/') != tmpremotepath.TrimEnd('/')", "Uploadfile-16");
                            // The compare ignores trailing slashes. Example: home "/home/u" and
                            // target "/srv/x" build "/home/u/srv/x/", which differs from the
                            // target and throws after the folders were created.
                            if (FullRemoteDirectoryPath.TrimEnd('/') != tmpremotepath.TrimEnd('/'))
                            {
                                CFtpLog.LogMessageSnap("throw new CFtpException(tmpremotepath != FullRemoteDirectoryPath condition is fialed tmpremotepath =  + tmpremotepath +   FullRemoteDirectoryPath= + FullRemoteDirectoryPath);", "Uploadfile-17");
                                throw new CFtpException("tmpremotepath != FullRemoteDirectoryPath condition is fialed tmpremotepath = " + tmpremotepath + " FullRemoteDirectoryPath=" + FullRemoteDirectoryPath);
                            }

                        }
                        else
                        {
                            throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                        }
                    }
                    else
                    {
                        throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                    }
                }


                // The local file is opened read-only and shared for reading. A missing file throws
                // and is logged like any other failure.
                oFile = new FileStream(FullLocalFilePath, System.IO.FileMode.Open, System.IO.FileAccess.Read, System.IO.FileShare.Read);

                ds = GetDataStream();

                if (!(ProcessTYPE('I')))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                // REST 0 clears any pending offset, so STOR writes the file from its start.
                ProcessREST(0L, false);

                // Data is stored under the name plus "._tmp" and renamed only after the server
                // confirms the transfer, so the real name never holds a partial upload.
                if (!(ProcessSTOR((filename + "._tmp"))))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                TotalBytes = oFile.Length;
                // The progress step is 1% of the local file size, as in DownloadFile. An empty
                // file sends no blocks and goes straight to the transfer check.
                TotalStepSize = (TotalBytes / 100);
                StepSize = 0;

                ds.Open();

                BufferSize = 8192;
                Arr = new byte[BufferSize];
                BytesRead = oFile.Read(Arr, sOffset, BufferSize);

                while (BytesRead != 0)
                {

                    // BytesRead is passed as the count, so the last, shorter block sends only the
                    // bytes read.
                    ds.Write(ref Arr, ref sOffset, ref BytesRead);

                    TransferedBytes += BytesRead;

                    //'// Update status
                    StepSize += BytesRead;

                    if (StepSize > TotalStepSize)
                    {
                        try
                        {
                            Percent = Convert.ToInt32(((Convert.ToDouble(TransferedBytes) / Convert.ToDouble(TotalBytes)) * 100));
                            RaiseFileTransferProgressEvent(this, new CFtpFileTransferProgressEventArgs(TotalBytes, TransferedBytes, Percent));
                        }
                        catch
                        {
                            // Do nothing, progress doenst need to be updated anyway
                        }
                        StepSize = 0;
                    }

                    // The abort flag is checked after each block, once the block has been sent.
                    if (m_FlagAbort)
                    {
                        m_FlagAbort = false;
                        ds.Close();
                        throw new CFtpException("User abort");
                    }

                    //'// Read next portion
                    BytesRead = oFile.Read(Arr, sOffset, BufferSize);
                }

                ds.Close();
                // The transfer must be confirmed before the rename, so an unconfirmed upload stays
                // under its temporary name.
                TestTransferResult();

                //'// Rename file
                if (!(ProcessRENAME((filename + "._tmp"), filename)))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                success = true;

            }
            catch (CFtpException E)
            {
                CFtpLog.LogMessage(E.Message, "CE.Message UploadFile(" + FtpDetails.Host + ") Filename=" + filename);
            }
            catch (SystemException E)
            {
                CFtpLog.LogMessage(E.Message, "SE.Message UploadFile(" + FtpDetails.Host + ") Filename=" + filename);
            }
            catch (Exception E)
            {
                CFtpLog.LogMessage(E.Message, "E.Message UploadFile(" + FtpDetails.Host + ") Filename=" + filename);
            }
            finally
            {
                if (ds != null)
                {
                    ds = null;
                }
                if (oFile != null)
                {
                    oFile.Close();
                }
                GetBackToRootDirectory();
            }

            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                if (!(CFtpSnapShot.UpdateSnapShotTempFile(m_FtpDetails.Bookmark, FullRemoteDirectoryPath, filename, true, "Uploadfile", "FTP")))
                {
                    CFtpLog.LogMessageSnap(snapWarning, "Uploadfile");
                }
                result = true;
            }

            m_IsTransferring = false;
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            // As in DownloadFile, any failure clears IsConnected.
            if (!(result))
            {
                m_ConnectionStatus.IsConnected = false;
            }

            return result;
        }

        //'// Upload file to current remote directory
        public bool UploadFileTime(string FullRemoteDirectoryPath)
        {
            // Stores a small file named "-.txt" in the given directory. GetServerTime then reads
            // the server's clock from its MDTM time. Each failed step returns false at once and
            // raises no events.
            m_IsBusy = true;
            m_IsTransferring = true;

            CFtpDataStream ds = null;

            int BytesRead = 0;
            byte[] Arr = null;
            int sOffset = 0;

            string FileName = "";
            FileName = "-.txt";

            // CWD also refreshes CurrentDirectory through PWD, so the probe lands in the directory
            // that was asked for.
            if (!(ProcessCWD(FullRemoteDirectoryPath)))
            {
                return false;
            }

            ds = GetDataStream();

            if (!ProcessTYPE('I')){
                return false;
            }

            if (!ProcessREST(0L, false))
            {
               return false;
            }

            if (!ProcessSTOR(FileName))
            {
               return false;
            }

            ds.Open();

            Arr = new byte[8192];
            // BitConverter.GetBytes of a char returns its two-byte UTF-16 value. This replaces the
            // 8192-byte buffer, so the stored file is two bytes long.
            Arr = (BitConverter.GetBytes('-'));
            BytesRead = (Buffer.ByteLength(Arr));

            // BytesRead is set to 0 after the first write, so this loop sends the buffer exactly
            // once.
            while (BytesRead != 0)
            {
                ds.Write(ref Arr, ref sOffset, ref BytesRead);
                BytesRead = 0;
            }

            ds.Close();
            // Throws if the server does not confirm the transfer. Unlike the other failures here,
            // that exception reaches the caller.
            TestTransferResult();


            if ((ds != null))
            {
                ds = null;
            }

            return true;
        }

        //'// Explore and download remote directory into local directory, recursively
        public bool DownloadDirectory(string FullRemoteDirectoryPath, string FullLocalDirectoryPath, string Comment, bool IsManual)
        {
            // Files are not downloaded here. ExploreRemote lists the tree and raises
            // AddFileToQueue for each file that still needs fetching, so the returned size is what
            // was explored.
            m_IsBusy = true;
            bool result = false;

            string okStateMessage = ("Successfully Explored remote directory " + FullRemoteDirectoryPath);
            string cantStateMessage = ("Could not explore remote directory " + FullRemoteDirectoryPath);

            bool success = false;
            long TotalBytes = 0;

            bool SnapshotExists;
            CFtpSnapShot snap = null;

            try
            {
                // When a snapshot already exists for the bookmark, ExploreRemote builds a new
                // snapshot tree of the listings.
                SnapshotExists = CFtpSnapShot.SnapShotExists(m_FtpDetails.Bookmark);

                // A non-numeric Comment names a local subfolder and is passed on with a trailing
                // "-". A numeric Comment is passed unchanged and chooses a remote path level for
                // the local name.
                if (Microsoft.VisualBasic.Information.IsNumeric(Comment) == false)
                {
                    if (Comment == "")
                    {
                        if (IsManual)
                        {
                            // Example: a manual download into "C:\\data\\site\\" takes "site" as
                            // the comment, and ExploreRemote receives "site-". For a non-manual
                            // call with an empty comment, ExploreRemote receives "-".
                            Comment = FullLocalDirectoryPath.TrimEnd(new char[] { '\\' });
                            Comment = Comment.Substring(Comment.LastIndexOf('\\') + 1);
                        }
                        success = ExploreRemote(FullRemoteDirectoryPath, FullLocalDirectoryPath, ref TotalBytes, SnapshotExists, ref snap, (Comment + '-'));
                    }
                    else
                    {
                        // A named comment gets its own local folder. Exploring then starts inside
                        // that folder, so every queued path lies beneath it.
                        if (!System.IO.Directory.Exists((FullLocalDirectoryPath + Comment)))
                        {
                            System.IO.Directory.CreateDirectory((FullLocalDirectoryPath + Comment));
                        }

                        success = ExploreRemote(FullRemoteDirectoryPath, (FullLocalDirectoryPath + Comment + '\\'), ref TotalBytes, SnapshotExists, ref snap, (Comment + '-'));
                    }
                }
                else
                {
                    success = ExploreRemote(FullRemoteDirectoryPath, FullLocalDirectoryPath, ref TotalBytes, SnapshotExists, ref snap, Comment);
                }

                // Example: 1,572,864 bytes is 1,572,864 / 1024 / 1024 = 1.5, rounded to two
                // decimals, so the message ends "Total 1.5MB".
                okStateMessage = (okStateMessage + " - Total " + Convert.ToString(Math.Round(((Convert.ToDouble(TotalBytes) / Convert.ToDouble(1024)) / Convert.ToDouble(1024)), 2)) + "MB");

            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "DownloadFolder");
            }
            finally
            {
                // The explore calls change the server directory at each level, so the session is
                // put back in the home directory afterwards.
                GetBackToRootDirectory();
            }

            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                result = true;
            }
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            return result;
        }


        //'// Explore and download remote directory into local directory, recursively
        public bool DownloadUsingLog(string FullLocalDirectoryPath, string FullRemoteDirectoryPath)
        {
            m_IsBusy = true;
            bool result = false;

            string okStateMessage = ("Successfully Explored remote directory " + FullRemoteDirectoryPath);
            string cantStateMessage = ("Could not explore remote directory " + FullRemoteDirectoryPath);

            bool success = false;
            long TotalBytes = 0;

            try
            {

                // This is the three-argument overload, which takes the local path before the
                // remote one. It looks only at one remote directory and queues only matching XML
                // files, to be downloaded and deleted.
                success = ExploreRemote(FullLocalDirectoryPath, FullRemoteDirectoryPath, ref TotalBytes);

                okStateMessage = (okStateMessage + " - Total " + Convert.ToString(Math.Round(((Convert.ToDouble(TotalBytes) / Convert.ToDouble(1024)) / Convert.ToDouble(1024)), 2)) + "MB");

            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "DownloadFolder");
            }
            finally
            {
                GetBackToRootDirectory();
            }

            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                result = true;
            }
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            return result;
        }


        //'// Explore and upload local directory into remote directory, recursively
        public bool UploadDirectory(string FullLocalDirectoryPath, string FullRemoteDirectoryPath)
        {

            bool result = false;
            m_IsBusy = true;

            string okStateMessage = ("Successfully Explored local directory " + FullLocalDirectoryPath);
            string cantStateMessage = ("Could not explore local directory " + FullLocalDirectoryPath);

            bool success = false;
            long TotalBytes = 0;

            try
            {
                // The remote tree is created as it is walked, and local files are queued for
                // upload, not sent here. Only the size total is reported.
                success = this.ExploreLocal(FullLocalDirectoryPath, FullRemoteDirectoryPath, ref TotalBytes);
                okStateMessage = (okStateMessage + " - Total " + Convert.ToString(Math.Round(((Convert.ToDouble(TotalBytes) / Convert.ToDouble(1024)) / Convert.ToDouble(1024)), 2)) + "MB");
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "UploadFolder");
            }


            if (success == false)
            {
                RaiseErrorOccuredEvent(this, new CFtpErrorOccuredEventArgs(cantStateMessage));
                okStateMessage = "";
            }
            else
            {
                result = true;
            }
            RaiseStateChangedEvent(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, okStateMessage));

            return result;
        }

        //'// List remote directory
        public bool ListCurrentDirectory()
        {
            // A cached listing of the current directory is used when present, so this may not
            // contact the server.
            return GetList(false);
        }

        //'// Remove cached directory listing
        public void RemoveCache(string Path)
        {
            // Does nothing when the path is not cached.
            int i = m_FtpCache.FindCacheIndex(Path);
            if (i >= 0)
            {
                m_FtpCache.RemoveCache(i);
            }
        }

        //'// Connect to ftp server
        private bool DirectConnect()
        {
            IPHostEntry IPEntry;

            //'// Log connecting
            if (StateChanged != null)
            {
                StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.CONNECTING, ("Connecting to " + m_FtpDetails.Host + " ...")));
            }

            //'// Resolve server IP
            if (m_FtpDetails.Host == "")
            {
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Site details are not available(" + m_FtpDetails.Bookmark + ")")));
                }
                return false;
            }

            try
            {
                IPEntry = Dns.Resolve(m_FtpDetails.Host);
            }
            catch (SocketException E)
            {
                CFtpLog.LogMessage((E.Message), "DirectConnect");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Unable to connect.")));
                }
                return false;
            }

            // Only the first resolved address is tried, and its text form is also kept in the
            // connection status.
            m_ConnectionStatus.IPAddress = IPEntry.AddressList.GetValue(0).ToString();

            //'// Connect socket
            try
            {
                // An out-of-range port and a socket failure are reported separately. Both return
                // false with the status still disconnected.
                m_SckConnection.Connect(m_ConnectionStatus.IPAddress, m_FtpDetails.Port);
            }
            catch (ArgumentOutOfRangeException)
            {
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- Invalid port")));
                }
                return false;
            }
            catch (SocketException E)
            {
                CFtpLog.LogMessage((E.Message), "DirectConnect");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Unable to connect.")));
                }
                return false;
            }

            // Marked connected before the welcome is read, so Connect later sends QUIT and closes
            // if login fails.
            m_ConnectionStatus.IsConnected = true;

            //'// Log connected
            if (StateChanged != null)
            {
                StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.CONNECTED, ("Connected to " + m_FtpDetails.Host + ", waiting for response...")));
            }

            //'// Get server welcome and negitiate login
            try
            {
                // The first reply is the server welcome, which must be the service-ready code
                // before USER is sent.
                m_LastResponse = new CFtpResponse(m_SckConnection.GetStream());
                if (m_LastResponse.ResponseCode != (int)CFtpResponse.ResponseCodes.SERVICEREADY)
                {
                    if (ErrorOccured != null)
                    {
                        ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- Service unavailable")));
                    }
                    return false;
                }

                SendCommand(("USER " + m_FtpDetails.Username), false);
                // PASS is sent only when the server asks for it after USER. A server that logs in
                // straight after USER skips it.
                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.USERACCEPTEDWAITINGPASS)
                {
                    SendCommand(("PASS " + m_FtpDetails.Password), false);
                }

                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.USERLOGGEDIN)
                {
                    //'// Get Server settings
                    GetServerInformation();

                    //'// Notify connection state
                    if (StateChanged != null)
                    {
                        StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.LOGGEDIN, ("Login complete")));
                    }

                    return true;
                }
                else if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.USERNOTLOGGEDIN)
                {
                    if (ErrorOccured != null)
                    {
                        ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Unable to Logged in...")));
                    }
                }

                if (StateChanged != null)
                {
                    StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.NOTLOGGEDIN, ("Could not login to " + m_FtpDetails.Host)));
                }
                return false;

            }
            catch (Exception e)
            {
                CFtpLog.LogMessage((e.Message), "DirectConnect");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Unable to connect.")));
                }
                Close();
            }
            return false;
        }

        //'// Connect to ftp server over proxy server
        private bool ProxyServerConnection()
        {
            IPHostEntry IPEntry;

            //'// Log connecting
            if (StateChanged != null)
            {
                StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.CONNECTING, ("Connecting to proxy server " + m_FtpDetails.Proxy.Host + " ...")));
            }

            //'// Resolve server IP
            if (m_FtpDetails.Host == "")
            {
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Site details are not available(" + m_FtpDetails.Bookmark + ")")));
                }
                return false;
            }

            try
            {
                // DNS resolves the proxy host. The target host is never resolved locally on this
                // path.
                IPEntry = Dns.Resolve(m_FtpDetails.Proxy.Host);
            }
            catch (SocketException E)
            {
                CFtpLog.LogMessage((E.Message), "ProxyServerConnection");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- No dns entry")));
                }
                return false;
            }

            m_ConnectionStatus.IPAddress = IPEntry.AddressList.GetValue(0).ToString();

            //'// Connect socket
            try
            {
                m_SckConnection.Connect(m_ConnectionStatus.IPAddress, m_FtpDetails.Proxy.Port);
            }
            catch (ArgumentOutOfRangeException)
            {
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- Invalid port")));
                }
                return false;
            }
            catch (SocketException E)
            {
                CFtpLog.LogMessage((E.Message), "ProxyServerConnection");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- " + E.Message)));
                }
                return false;
            }

            //'// Log connected
            if (StateChanged != null)
            {
                StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.CONNECTED, ("Connected to proxy server, waiting for response...")));
            }

            //'// Get server welcome and negitiate login
            try
            {
                m_LastResponse = new CFtpResponse(m_SckConnection.GetStream());
                if (m_LastResponse.ResponseCode != (int)CFtpResponse.ResponseCodes.SERVICEREADY)
                {
                    if (ErrorOccured != null)
                    {
                        ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- Service unavailable")));
                    }
                    return false;
                }

                // The proxy learns the target from the user name. Example: user "u", host "h" and
                // port 2121 give "USER u@h:2121"; with port 21 the suffix is left out, giving
                // "USER u@h".
                SendCommand(("USER " + m_FtpDetails.Username + "@" + m_FtpDetails.Host + (m_FtpDetails.Port == 21 ? "" : ":" + m_FtpDetails.Port)), false);

                // Marked connected only after the proxy has accepted a command. A failed login
                // closes the socket below.
                m_ConnectionStatus.IsConnected = true;

                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.USERACCEPTEDWAITINGPASS)
                {
                    SendCommand(("PASS " + m_FtpDetails.Password), false);
                }

                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.USERLOGGEDIN)
                {
                    //'// Get Server settings
                    GetServerInformation();

                    //'// Notify connection state
                    if (StateChanged != null)
                    {
                        StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.LOGGEDIN, ("Login complete")));
                    }

                    return true;
                }

                if (StateChanged != null)
                {
                    StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.NOTLOGGEDIN, ("Could not login to " + m_FtpDetails.Host)));
                }
                Close();
                return false;

            }
            catch (Exception e)
            {
                CFtpLog.LogMessage((e.Message), "ProxyServerConnection");
                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error- Could not connect to server")));
                }
                Close();
            }
            return false;
        }

        //'// Close socket
        private void Close()
        {
            try
            {

                // The socket is closed and dropped first. Any later command then fails in
                // SendCommand and comes back here.
                if ((m_SckConnection != null))
                {
                    m_SckConnection.Close();
                    m_SckConnection = null;
                }

                // NOTCONNECTED is raised only when the flag was still set, and the flag is cleared
                // first, so one connection reports it once. Errors are logged, not thrown.
                if (m_ConnectionStatus.IsConnected)
                {
                    m_ConnectionStatus.IsConnected = false;
                    if (StateChanged != null)
                    {
                        StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.NOTCONNECTED, ("Disconnected")));
                    }
                }
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "Close");
            }

        }

        public bool ConnectionStatusFromServer()
        {
            // Just test
            SendCommand("PWD", false);
            return false;
        }

        //'// Get server response and update last response
        private void GetServerResponse(bool raiseerror)
        {
            bool wasBusy;
            // The flag is forced on while the reply is parsed and restored in finally, so reading
            // a reply never changes the caller's busy state.
            wasBusy = m_IsBusy; // Store last busy state
            m_IsBusy = true; // Lock state

            System.IO.Stream s = m_SckConnection.GetStream();

            try
            {
                //'// Parse response
                m_LastResponse = new CFtpResponse(s);

                //'// Raise response event
                if (ResponseReceived != null)
                {
                    ResponseReceived(this, new CFtpResponseEventargs(m_LastResponse.ResponseCode, m_LastResponse.Responses));
                }

                //'// Close ftp connection when required by server
                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.SERVICEUNAVAILABLE)
                {
                    Close();
                }
            }
            catch (CFtpException ce)
            {
                // Read failures always close the connection. An error event is raised only when
                // the caller asked for one; SendCommand passes false.
                if (raiseerror && (this.ErrorOccured != null))
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error:" + ce.Message)));
                }
                Close();
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage(e.Message, "GetServerResponse");
                if (raiseerror && (this.ErrorOccured != null))
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error:Unable to get response from server")));
                }
                Close();
            }
            finally
            {
                m_IsBusy = wasBusy; // Restore  busy state
            }
        }


        public bool GetConnectionTimeOut(bool raiseerror)
        {
            m_IsBusy = true;

            Socket s = m_SckConnection.GetSocket;
            IntPtr handlevalue = s.Handle;

            try
            {
                // No bytes waiting on the socket is reported as a timeout, returning true.
                // Otherwise the pending reply is read, the connection is closed and false is
                // returned.
                if (s.Available == 0)
                {
                    //'// Connection in timeout
                    return true;
                }

                GetServerResponse(false);
                Close();
                return false;

            }
            catch (Exception e)
            {
                CFtpLog.LogMessage((e.Message), ("ee.Message GetConnectionTimeOut(" + FtpDetails.Host + ")"));
            }
            return false;

        }

        //'// Get server settings (resume support and home dir)
        private void GetServerInformation()
        {
            string CurrDir = "";

            //'// Check resume support
            ProcessTYPE('I'); // in binary mode: servers may refuse REST in ASCII mode
            // REST 1 probes resume support: the pending-action reply means the server accepts an
            // offset.
            bool result = ProcessREST(1, false);
            m_ConnectionStatus.IsResumeSupported = result;

            //'// Abord rest
            ProcessREST(0, false);

            //'// Get system
            ProcessSYST(false);

            //'// Get current/default directory
            if (ProcessPWD(ref CurrDir, false))
            {
                m_ConnectionStatus.HomeDirectory = CurrDir;
            }
        }

        //'// Send command
        //'// -- Protocol support
        private bool ProcessREST(long Offset, bool RaiseError)
        {
            SendCommand(("REST " + Convert.ToString(Offset)), RaiseError);
            // True only for the pending-action reply that a server gives when it accepts an
            // offset.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONPENDING)
            {
                return true;
            }
            return false;
        }


        //'// -- Protocol support
        private bool ProcessSYST(bool RaiseError)
        {
            // Group 2 is everything after the first whitespace. Example: "215 UNIX Type: L8" gives
            // "UNIX Type: L8".
            Regex re = new Regex(@"(\s)(.*)");
            SendCommand(("SYST"), RaiseError);

            if ((m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.SYSTSUCCESS))
            {
                Match re_Match = re.Match(Convert.ToString(m_LastResponse.Responses.Peek()));
                m_ConnectionStatus.ServerInformation = re_Match.Groups[2].Value;
                return true;
            }
            else
            {
                // A failed SYST still sets readable text, so the server information is never left
                // empty after login.
                m_ConnectionStatus.ServerInformation = ("Not available");
                return false;
            }
        }

        //'// -- Protocol support
        private bool ProcessPWD(ref string CurrDir, bool RaiseError)
        {
            // The match is greedy, so group 2 runs from the first quote to the last. Example: `257
            // "/pub" is current directory` gives /pub.
            Regex re = new Regex(("(\")(.*)(\")"));

            SendCommand(("PWD"), RaiseError);
            if ((m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.PWDSUCCESS))
            {
                Match re_Match = re.Match(((string)(m_LastResponse.Responses.Peek())));
                // Every successful PWD updates CurrentDirectory. ProcessCWD relies on this, and
                // the cache and Rename read the value.
                m_ConnectionStatus.CurrentDirectory = re_Match.Groups[2].Value;
                CurrDir = re_Match.Groups[2].Value;
                return true;

            }

            return false;
        }

        //'// -- Protocol support
        public bool GetList(ref CFtpDirectory Directory, bool Downloaded)
        {
            bool result = false;
            bool error = false;
            try
            {
                //'// Connect socket
                m_FtpDataStream = GetDataStream();
            }
            catch (Exception E)
            {
                CFtpLog.LogMessage("Connection Refused " + E, "GetList");
                error = true;
            }
            // A data stream that cannot be created is only logged, and the method returns false
            // without sending any command.
            if (error)
            {
                return result;
            }

            //'// Notify data recived
            Queue lines = new Queue();
            string line = "";

            if (ProcessTYPE('A') && ProcessLIST())
            {
                m_FtpDataStream.Open();
                line = m_FtpDataStream.ReadLine();
                while (line != null)
                {
                    lines.Enqueue(line);
                    line = m_FtpDataStream.ReadLine();

                    // The abort flag is checked after each line. The exception leaves this method
                    // uncaught and reaches the caller.
                    if (m_FlagAbort)
                    {
                        m_FtpDataStream.Close();
                        m_FlagAbort = false;
                        throw new CFtpException("User aborted");
                    }

                }

                m_FtpDataStream.Close();
                m_FtpDataStream = null;

                //'// Create dir listing
                Directory = new CFtpDirectory(m_ConnectionStatus.CurrentDirectory, lines, Downloaded);

                // If the last reply is still the opening one from LIST, the closing reply is read
                // now. The listing counts as successful only when the data channel was reported
                // closed.
                if (!(m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL))
                {
                    Stream s = m_SckConnection.GetStream();
                    GetServerResponse(true);
                }
                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL)
                {
                    result = true;
                }
            }

            m_FtpDataStream = null;

            return result;
        }


        public string GetFileCreatedTime(string RemotePath, bool Downloaded)
        {
            CFtpDirectory Directory;
            string filetimestamp = "";

            try
            {
                //'// Connect socket
                m_FtpDataStream = GetDataStream();
            }
            catch (Exception E)
            {
                // The exception is thrown again, so a data stream that cannot be created reaches
                // the caller.
                throw E;
            }

            //'// Notify data recived
            Queue lines = new Queue();
            string line = "";

            // LIST is sent with a path, expected to be a single file, and the timestamp of the
            // first file entry in the listing is returned.
            if (ProcessTYPE('A') && ProcessLIST(RemotePath))
            {
                m_FtpDataStream.Open();
                line = m_FtpDataStream.ReadLine();
                while (line != null)
                {
                    lines.Enqueue(line);
                    line = m_FtpDataStream.ReadLine();

                    if (m_FlagAbort)
                    {
                        m_FtpDataStream.Close();
                        m_FlagAbort = false;
                        throw new CFtpException("User aborted");
                    }

                }

                m_FtpDataStream.Close();

                //'// Create dir listing
                Directory = new CFtpDirectory(m_ConnectionStatus.CurrentDirectory, lines, Downloaded);

                // If the listing holds no file entry, this indexing throws to the caller.
                filetimestamp = Directory.Files[0].Timestamp;

                // The closing reply is read if still pending. The timestamp is returned whether or
                // not that reply confirms the transfer.
                if (m_LastResponse.ResponseCode != (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL)
                {
                    System.IO.Stream s = m_SckConnection.GetStream();
                    GetServerResponse(true);
                }
            }

            m_FtpDataStream = null;
            return filetimestamp;
        }

        public bool GetList(ref CFtpDirectory Directory)
        {
            // Always contacts the server. The cache is used only by the private GetList(bool).
            return GetList(ref Directory, false);
        }

        //'// Get list of directory content
        private bool GetList(bool ForceRefresh)
        {
            bool gotlist = false;
            CFtpDirectory ftpDir;
            int cacheIndex;
            ftpDir = null;

            string message = "";

            //'// Find out if there is cache for current directory
            cacheIndex = m_FtpCache.FindCacheIndex(m_ConnectionStatus.CurrentDirectory);

            bool FromFTP;

            //'// Check if we need to refresh or no cache
            if ((cacheIndex == -1) || (ForceRefresh == true))
            {
                //'// We don't have cache list, list it
                FromFTP = true;
                gotlist = GetList(ref ftpDir);
            }
            else
            {
                // '// Get cached directory listing
                ftpDir = m_FtpCache[cacheIndex];
                FromFTP = false;
                // A cached entry counts as a listing unless it is null.
                gotlist = (!(ftpDir == null));
            }

            //'// Check result
            if (gotlist)
            {
                if (FromFTP)
                {
                    if (cacheIndex == -1)
                    {
                        // '// Add as new cache
                        m_FtpCache.Add(ftpDir);
                    }
                    else if (ForceRefresh == true)
                    {
                        //'// Replace existing
                        m_FtpCache.ReplaceCacheAt(cacheIndex, ftpDir);
                    }
                }
                else
                {
                    // The message tells ListingComplete handlers that the listing came from the
                    // cache. After a fresh listing it is empty.
                    message = ("Using cached directory listing for " + m_ConnectionStatus.CurrentDirectory);
                }

                if (ListingComplete != null)
                {
                    ListingComplete(this, new CFtpListingCompleteEventArgs(ftpDir, message));
                }
            }
            else
            {
                // On failure ErrorOccured is raised and ListingComplete is not.
                message = "LIST ERROR";

                if (ErrorOccured != null)
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(message));
                }
            }

            return gotlist;
        }

        //'// -- Data connection
        private CFtpDataStream GetDataStream()
        {
            //'// Act according to transfer mode
            if ((m_FtpDetails.TransferMode == FtpTransferMode.Pasv))
            {
                return (new CFtpPassiveDataStream(this));
            }
            return (new CFtpActiveDataStream(this, GetLocalIp()));
        }

        //'// -- Protocol support
        private bool ProcessTYPE(char Type)
        {
            // 'A' is used for listings and 'I' for file transfers. Errors are reported through
            // ErrorOccured.
            SendCommand(("TYPE " + Type), true);
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.COMMANDSUCCESS)
            {
                return true;
            }
            return false;
        }

        //'// Send LIST (without raising errors)
        //'// -- Protocol support
        private bool ProcessLIST()
        {
            // The registry value must parse as a boolean ("true" or "false"). Any other text makes
            // Convert.ToBoolean throw out of the listing.
            if (Convert.ToBoolean(CRegistry.GetSetting("CFTP", "TRANSFERACTION", "SHOWHIDDEN", "false")))
            {
                SendCommand(("LIST -ah"), true);
            }
            else
            {
                SendCommand(("LIST"), true);
            }


            // Either opening reply counts as success. The closing reply is accepted too, and
            // GetList then finds it already in place and reads no further reply.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.FILEOKBEGINOPENDATACHANNEL || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.DATACHANNELOPENEDTRANSFERSTART || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL)
            {
                return true;
            }
            return false;
        }

        //'// -- Protocol support
        private bool ProcessLIST(string remotepath)
        {
            SendCommand(("LIST " + remotepath), true);
            // Same reply rules as the plain LIST, but the path is sent as its argument and the
            // hidden-files setting is not read.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.FILEOKBEGINOPENDATACHANNEL || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.DATACHANNELOPENEDTRANSFERSTART || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL)
            {
                return true;
            }
            return false;
        }

        //'// Get local client side ip address
        private string GetLocalIp()
        {
            try
            {
                // The address of the control connection's local end. An empty string is returned
                // when it cannot be read, for example when the socket is missing.
                return ((IPEndPoint)m_SckConnection.GetSocket.LocalEndPoint).Address.ToString();
            }
            catch
            {
                return "";
            }
        }

        private void RaiseStateChangedEvent(object sender, CFtpStateChangedEventArgs e)
        {
            //'// Reset busy state
            if ((e.State == CFtpStateChangedEventArgs.StateConstants.IDLE))
            {
                // The busy flag is cleared before handlers run, so a StateChanged handler can
                // start the next operation at once.
                m_IsBusy = false;
            }

            if ((StateChanged != null))
            {
                StateChanged(sender, e);
            }

        }

        //'// -- Protocol support
        private bool ProcessMKD(string Name)
        {
            SendCommand(("MKD " + Name), true);
            // MKD success is recognised by the same reply code as PWD.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.PWDSUCCESS)
            {
                return true;
            }
            return false;
        }

        //'// -- Protocol support
        private bool ProcessDELE(string name)
        {
            SendCommand(("DELE " + name), true);
            // Only the file-action-complete reply counts as deleted.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
            {
                return true;
            }
            return false;
        }

        private void GetBackToRootDirectory()
        {
            try
            {
                // Goes to "/" while the home directory is unknown. Errors are swallowed because
                // this runs from finally blocks.
                if (m_ConnectionStatus.HomeDirectory == "")
                {
                    ProcessCWD("/");
                }
                else
                {
                    ProcessCWD(m_ConnectionStatus.HomeDirectory);
                }
            }
            catch
            {

            }
        }

        //'// -- Protocol support
        private bool ProcessCWD(string Name)
        {
            string CurrDir = "";

            SendCommand(("CWD " + Name), true);
            // Both the file-action-complete and the PWD-style reply are accepted. PWD then
            // confirms the new directory and refreshes CurrentDirectory.
            if (((m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE) || (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.PWDSUCCESS)))
            {
                // If PWD fails after a successful CWD, the method still returns false, so callers
                // treat the change as failed.
                if (ProcessPWD(ref CurrDir, true))
                {
                    return true;
                }
            }
            return false;
        }

        private void RaiseErrorOccuredEvent(object sender, CFtpErrorOccuredEventArgs e)
        {
            if ((ErrorOccured != null))
            {
                ErrorOccured(sender, e);
            }
        }

        private bool RecursivelyDeleteDirectory(string Fullpath)
        {
            CFtpDirectory Directory;

            //'// Trim tailing '/'
            if (Fullpath.EndsWith("/"))
            {
                // Example: "/a/b/" becomes "/a/b", and the directory name "b" is taken from it
                // below.
                Fullpath = Fullpath.TrimEnd(new char[] { '/' });
            }

            //'// Change remote directory and get listing
            if (!(ProcessCWD(Fullpath)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            //'// Get remote listing
            Directory = null;
            if (!(GetList(ref Directory)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            //'// Delete files
            if (!(Directory.Files == null))
            {
                // Files are deleted by bare name, which works because the server was just moved
                // into this directory.
                foreach (FtpItemInfo File in Directory.Files)
                {
                    if (!(ProcessDELE(File.Name)))
                    {
                        throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                    }
                }
            }

            //'// Recursively delete directories
            if (!(Directory.SubDirectories == null))
            {
                // Each recursive call ends with CDUP back into this directory before its RMD, so
                // later DELE and RMD calls here still run in the right place.
                foreach (FtpItemInfo SubDir in Directory.SubDirectories)
                {
                    if (!(RecursivelyDeleteDirectory(SubDir.Fullpath)))
                    {
                        throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                    }
                }
            }

            //'// Cup
            if (!(ProcessCDUP()))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }
            else
            {
                //'// Remove directory
                int LastSlash;
                LastSlash = Fullpath.LastIndexOf(@"/");
                string DirName;
                DirName = Fullpath.Substring((LastSlash + 1));

                if (!(ProcessRMD(DirName)))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }

                // Success is only reported as true; every failure above throws with the server's
                // reply text.
                return true;
            }

        }

        //'// -- Protocol support
        private bool ProcessCDUP()
        {

            // After CDUP, PWD refreshes CurrentDirectory, so the cache key matches the parent
            // directory.
            SendCommand(("CDUP"), true);
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
            {
                string CurrDir = "";
                return ProcessPWD(ref CurrDir, true);
            }
            return false;

        }

        private bool ProcessRMD(string Name)
        {
            SendCommand(("RMD " + Name), true);
            // Only the file-action-complete reply counts as removed.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
            {
                return true;
            }
            return false;
        }

        //'// -- Protocol support
        private long GetFileSize(string FileName)
        {
            long result = 0;
            try
            {
                SendCommand(("SIZE " + FileName), true);
                // Example: "213 1234" gives Substring(4) "1234", so the size is 1234. Any other
                // reply, or a parse failure, gives 0.
                if (m_LastResponse.ResponseCode == 213)
                {
                    //'// Parse responce
                    string Resp = (string)LastResponse.Responses.Peek();
                    result = Convert.ToInt64(Resp.Substring(4));
                }
            }
            catch
            {
                //'// Do nothing, ignore errors
            }
            return result;
        }

        //'// -- Protocol support
        private bool ProcessRENAME(string OldName, string NewName)
        {
            //'// Send rename part 1
            SendCommand(("RNFR " + OldName), true);
            // RNTO is sent only after RNFR is accepted with the pending-action reply. Success
            // needs the final completion reply.
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONPENDING)
            {
                //'// Send rename part 2
                SendCommand(("RNTO " + NewName), true);
                if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
                {
                    return true;
                }
            }
            return false;
        }

        //'// -- Protocol support
        private bool ProcessSTOR(string Name)
        {
            SendCommand(("STOR " + Name), true);
            // Either opening reply means the server is ready for data, and anything else is a
            // failure.
            if (!(m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.DATACHANNELOPENEDTRANSFERSTART || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.FILEOKBEGINOPENDATACHANNEL))
            {
                return false;
            }

            return true;
        }

        private bool ExploreRemote(string FullLocalPath, string FullRemotePath, ref long BytesExplored)
        {

            // Only this one remote directory is visited. Subdirectories are not explored.
            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }

            // The local path must end in a backslash before file names are appended.
            if (!(FullLocalPath.EndsWith(@"\")))
            {
                FullLocalPath += @"\";
            }

            if (!(ProcessCWD(FullRemotePath)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            CFtpDirectory Directory;

            Directory = null;
            if (!(GetList(ref Directory)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            //'// Add files to queue


            System.IO.FileStream fs = null;

            if (!(Directory.Files == null))
            {


                foreach (FtpItemInfo File in Directory.Files)
                {
                    if (!IsPlainFileName(File.Name))
                    {
                        continue;
                    }

                    // Selects XML files whose name holds a word character, then "EC_", then a
                    // digit. Example: "AEC_1.xml" matches, while "EC_1.xml" does not because
                    // nothing comes before "EC_".
                    Regex rx = new Regex(@"\wEC_\d");
                    if (rx.IsMatch(File.Name) && System.IO.Path.GetExtension(File.Name).ToLower() == ".xml")
                    {
                        // Only matching files count towards the size total, including those that
                        // are skipped below.
                        BytesExplored += File.Size;


                        if (System.IO.File.Exists(FullLocalPath + @"\" + File.Name))
                        {
                            try
                            {
                                fs = System.IO.File.Open(FullLocalPath + @"\" + File.Name, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                                // A local copy of exactly the remote size is taken as complete and
                                // not queued again. An unreadable local file falls through and is
                                // queued.
                                if (fs.Length == File.Size)
                                {
                                    fs.Close();
                                    continue;
                                }
                                fs.Close();
                            }
                            catch
                            {

                            }
                        }

                        // Queued with the DownloadDelete action and no comment. The local
                        // directory is passed as a full path.
                        RaiseAddFileToQueueEvent(
                            this, new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, FullRemotePath, System.IO.Path.GetFullPath(FullLocalPath), File.Name, File.Size, CFtpAddFileToQueueEventArgs.ActionType.DownloadDelete, ""));
                    }


                }
            }
            return true;

        }

        //'// Explore remote path, add files to transfer queue
        private bool ExploreRemote(string FullRemotePath, string FullLocalPath, ref long BytesExplored, bool UpdateSnapShot, ref CFtpSnapShot Snapshot, string Comment)
        {

            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }

            if (!(FullLocalPath.EndsWith(@"\")))
            {
                FullLocalPath += @"\";
            }

            if (!(ProcessCWD(FullRemotePath)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            //'// Make new local directory if required
            int idx = 0;
            string FolderTitle = "";
            string LocalComment = "";
            string RemoveLevel = "";

            // A non-numeric comment creates a local folder named after the last remote segment.
            // Example: "/pub/data" creates "data" under FullLocalPath. The root creates no folder.
            if (Microsoft.VisualBasic.Information.IsNumeric(Comment) == false)
            {
                if ((FullRemotePath != "/"))
                {
                    //'// Get new directory
                    idx = FullRemotePath.LastIndexOf("/");
                    FolderTitle = FullRemotePath.Substring(idx + 1);

                    // Create local directory
                    if (!System.IO.Directory.Exists(FullLocalPath + FolderTitle))
                    {
                        System.IO.Directory.CreateDirectory(FullLocalPath + FolderTitle);
                    }
                }
            }

            //'// Get remote listing

            CFtpDirectory Directory;

            Directory = null;
            if (!(GetList(ref Directory)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            // The snapshot node for this level holds the listing, and each subdirectory's node is
            // added to it below.
            if (UpdateSnapShot)
            {
                Snapshot = new CFtpSnapShot();
                Snapshot.Directory = Directory;
            }
            string[] Pathinfo;
            char[] SplitSep;

            // A numeric comment N picks a remote path segment for the local name. Example: if the
            // path splits into "", "a", "b" and "c", N=0 picks "b" and N=1 picks "a". When N
            // exceeds the available levels, no name is used.
            if (Microsoft.VisualBasic.Information.IsNumeric(Comment))
            {
                SplitSep = new char[] { '/' };
                Pathinfo = Directory.Fullpath.Split(SplitSep);

                if ((Pathinfo.Length - 2) < Convert.ToInt32(Comment))
                {
                    LocalComment = ("");
                }
                else
                {
                    LocalComment = Pathinfo[Pathinfo.Length - 2 - Convert.ToInt32(Comment)];
                }


                RemoveLevel = "";
            }
            else if (!(Comment == ""))
            {
                LocalComment = "";
                if (FolderTitle == "")
                {
                    RemoveLevel = "";
                }
                else
                {
                    RemoveLevel = FolderTitle + '\\';
                }
            }

            //'// Add files to queue
            System.IO.FileStream fs = null;

            if (!(Directory.Files == null))
            {
                foreach (FtpItemInfo File in Directory.Files)
                {
                    if (!IsPlainFileName(File.Name))
                    {
                        continue;
                    }

                    // Every file with a plain name counts towards the total, including those
                    // already complete locally.
                    BytesExplored += File.Size;


                    // A file already present locally with the same size is skipped. If it cannot
                    // be opened, it is queued anyway.
                    if (System.IO.File.Exists(FullLocalPath + LocalComment + RemoveLevel + @"\" + File.Name))
                    {
                        try
                        {
                            fs = System.IO.File.Open(FullLocalPath + LocalComment + RemoveLevel + @"\" + File.Name, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                            if (fs.Length == File.Size)
                            {
                                fs.Close();
                                continue;
                            }
                            fs.Close();
                        }
                        catch
                        {

                        }
                    }

                    // The queued local directory includes RemoveLevel but not LocalComment. The
                    // comment itself is passed on for the handler to use.
                    this.RaiseAddFileToQueueEvent(
                        this, new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, FullRemotePath, System.IO.Path.GetFullPath(FullLocalPath + RemoveLevel), File.Name, File.Size, CFtpAddFileToQueueEventArgs.ActionType.Download, Comment));
                }
            }

            //'// Recursively explore sub directories
            CFtpSnapShot temp = null;
            if (!(Directory.SubDirectories == null))
            {
                foreach (FtpItemInfo SubDir in Directory.SubDirectories)
                {
                    // Trailing slashes are trimmed so the last segment can be checked as a plain
                    // name. Subdirectories named "." or "..", or with invalid characters, are
                    // skipped.
                    string subDirPath = SubDir.Fullpath;
                    if (subDirPath.EndsWith("/"))
                    {
                        subDirPath = subDirPath.TrimEnd(new char[] { '/' });
                    }

                    if (!IsPlainFileName(subDirPath.Substring(subDirPath.LastIndexOf("/") + 1)))
                    {
                        continue;
                    }

                    // Each recursive call enters its subdirectory by absolute path, so this loop
                    // never needs to return to the parent. FullLocalPath plus RemoveLevel makes
                    // nested local folders follow the remote tree.
                    if (!(ExploreRemote(subDirPath, FullLocalPath + RemoveLevel, ref BytesExplored, UpdateSnapShot, ref temp, Comment)))
                    {
                        throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                    }

                    if (UpdateSnapShot)
                    {
                        // The child's snapshot node, returned through temp, is added to this
                        // level's node.
                        Snapshot.AddSubDirectory(temp);
                    }
                }
            }

            return true;
        }

        //'// Explore remote path, add files to transfer queue
        public bool ExplorePath(string FullRemotePath, string FullLocalPath, string Comment)
        {
            try
            {
                // Only the local disk is touched. When the base folder exists, a subfolder named
                // by a non-empty comment is created under it, and true is returned.
                if (System.IO.Directory.Exists(FullLocalPath))
                {
                    if (Comment != "")
                    {
                        FullLocalPath = System.IO.Path.Combine(FullLocalPath, Comment);
                        Comment = "";
                    }

                    if (!System.IO.Directory.Exists(FullLocalPath))
                    {
                        System.IO.Directory.CreateDirectory(FullLocalPath);
                    }

                    return true;
                }
                else
                {
                    // A missing base folder gives false without creating anything. A creation
                    // error is logged and also gives false.
                    return false;
                }
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message + "Could't create Directory", "Explore Path");
                return false;
            }
        }

        //'// A single local file or folder name, without separators or relative parts
        private static bool IsPlainFileName(string name)
        {
            // Null, empty, "." and ".." are rejected first, because GetInvalidFileNameChars does
            // not cover them.
            if (name == null || name.Length == 0 || name == "." || name == "..")
            {
                return false;
            }
            return name.IndexOfAny(System.IO.Path.GetInvalidFileNameChars()) < 0;
        }

        private void RaiseAddFileToQueueEvent(object sender, CFtpAddFileToQueueEventArgs e)
        {
            if ((AddFileToQueue != null))
            {
                AddFileToQueue(sender, e);
            }
        }

        //'// Explore local path, add files to upload queue
        private bool ExploreLocal(string FullLocalPath, string FullRemotePath, ref long BytesExplored)
        {
            //'// Trim slashes
            if (FullRemotePath.EndsWith("/"))
            {
                // Example: "/up/" becomes "/up". An empty result falls back to "/".
                FullRemotePath = FullRemotePath.TrimEnd(new char[] { '/' });
            }

            if (FullRemotePath == "")
            {
                FullRemotePath = "/";
            }

            // The trailing backslash is trimmed so the last folder name can be taken below.
            // Example: "C:\\data\\site\\" becomes "C:\\data\\site".
            if (FullLocalPath.EndsWith(@"\"))
            {
                FullLocalPath = FullLocalPath.TrimEnd(new char[] { '\\' });
            }


            //'// Change remote directory
            if (!(ProcessCWD(FullRemotePath)))
            {
                throw new CFtpException(((string)(LastResponse.Responses.Peek())));
            }

            //'// Make new local directory if required
            int idx = 0;
            string newfolderName = "";
            // A bare drive such as "C:" has no folder name of its own, so no remote folder is made
            // for it.
            if (!FullLocalPath.EndsWith(":"))
            {
                //'// Get new directory
                idx = FullLocalPath.LastIndexOfAny(new char[] { '\\', '/' });
                newfolderName = FullLocalPath.Substring((idx + 1));

                //'// Create remote directory
                if (!(ProcessCWD(newfolderName)))
                {
                    ProcessMKD(newfolderName);
                }
            }

            //'// Add files to queue
            if (!(FullRemotePath.EndsWith(@"/")))
            {
                FullRemotePath += "/";
            }

            // Example: local "C:\\data\\site" with remote "/up" gives the remote directory
            // "/up/site/", and files are queued for that directory.
            FullRemotePath = FullRemotePath + newfolderName + "/";
            FullLocalPath += @"\";

            foreach (string files in System.IO.Directory.GetFiles(FullLocalPath))
            {
                // A file that cannot be opened counts as 0 bytes. Its size is read twice, once for
                // the total and once for the event.
                BytesExplored += FileLen(files);

                this.RaiseAddFileToQueueEvent(
                    this, new CFtpAddFileToQueueEventArgs(m_FtpDetails.Bookmark, FullRemotePath, FullLocalPath, System.IO.Path.GetFileName(files), FileLen(files), CFtpAddFileToQueueEventArgs.ActionType.Upload, ""));
            }
            //'// Recursively explore sub directories

            foreach (string dirs in System.IO.Directory.GetDirectories(FullLocalPath))
            {
                // Each subfolder recurses with the new remote directory as its parent, so the
                // local tree is mirrored level by level.
                if (!(ExploreLocal(dirs, FullRemotePath, ref BytesExplored)))
                {
                    throw new CFtpException(((string)(LastResponse.Responses.Peek())));
                }
            }

            return true;
        }

        private long FileLen(string filepath)
        {
            try
            {
                // Returns 0 for any file that cannot be opened for reading, for example a missing
                // or locked file.
                System.IO.FileStream fs = new System.IO.FileStream(filepath, System.IO.FileMode.Open, System.IO.FileAccess.Read);
                long result = fs.Length;
                fs.Close();
                return result;
            }
            catch
            {
                //'// Do nothing, ignore errors
            }
            return 0;
        }


        private bool ProcessAttribute(string Permission, string Path)
        {
            // Permission and path are sent exactly as given, for example "755" and a file name.
            // Only the command-success reply returns true.
            SendCommand(("SITE CHMOD " + Permission + " " + Path), true);
            if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.COMMANDSUCCESS)
            {
                return true;
            }
            else if (m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.COMMANDNOTUNDERSTOOD)
            {
                return false;
            }

            return false;
        }

        //'// -- Protocol support
        private bool ProcessRETR(string Name, ref long BytesToTransfer)
        {
            // Reads the size from a reply such as "a.txt(1234 bytes)": group 3 is "1234". The name
            // is escaped, so dots match literally.
            Regex re = new Regex(@"(" + Regex.Escape(Name) + @")(\()(.*)(\s.*\))");

            SendCommand(("RETR " + Name), true);
            // Both opening replies and the closing reply count as accepted. A closing reply here
            // means TestTransferResult will not need to read another.
            if (!(m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.DATACHANNELOPENEDTRANSFERSTART || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.FILEOKBEGINOPENDATACHANNEL || m_LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL))
            {
                return false;
            }
            //'// Try getting file size
            try
            {
                // Every line of the reply is checked, and the last match wins. Text that is not
                // numeric makes the conversion throw, and the size is reset to 0.
                foreach (string Line in m_LastResponse.Responses)
                {
                    if (re.IsMatch(Line))
                    {
                        //'// Parse size
                        BytesToTransfer = Convert.ToInt64(re.Match(Line).Groups[3].Value);
                    }

                }
            }
            catch
            {
                BytesToTransfer = 0;
            }
            return true;
        }

        private void RaiseFileTransferProgressEvent(object sender, CFtpFileTransferProgressEventArgs e)
        {
            if ((FileTransferProgressEvent != null))
            {
                FileTransferProgressEvent(sender, e);
            }
        }

        //'// Check that the server confirmed the finished transfer
        private void TestTransferResult()
        {
            // Either the closing-data reply or the file-action-complete reply confirms the
            // transfer.
            if (LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL || LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
            {
                return;
            }

            //'// Transfer ended with unknown data, get next response
            GetServerResponse(false);

            if (LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.CLOSINGDATACHANNEL || LastResponse.ResponseCode == (int)CFtpResponse.ResponseCodes.REQUESTFILEACTIONCOMPLETE)
            {
                return;
            }

            throw new CFtpException(((string)(LastResponse.Responses.Peek())));
        }

        //'// Send command according to transfer mode
        internal void SendCommand(string Cmd, bool raiseerror)
        {
            try
            {
                //'// Send command
                byte[] Data;
                // The command is encoded with the system's default code page and ends with CRLF,
                // as FTP requires.
                Data = System.Text.Encoding.Default.GetBytes((Cmd + '\r' + '\n'));

                Stream s = m_SckConnection.GetStream();
                s.Write(Data, 0, Data.Length);

                //'// Notify event
                if (Cmd.IndexOf("PASS") == 0)
                {
                    Cmd = "PASS *****";
                }
                else if (Cmd.IndexOf("LIST") == 0)
                {
                    Cmd = "LIST ";
                }
                if (CommandSent != null)
                {
                    CommandSent(this, new CFtpCommandEventargs(Cmd));
                }
                // The reply is read without an error event. A failure there closes the connection,
                // and the previous reply stays in m_LastResponse.
                GetServerResponse(false);
            }
            catch (CFtpException E)
            {
                if (raiseerror && (this.ErrorOccured != null))
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error:" + E.Message)));
                }
                Close();
            }
            catch (Exception e)
            {
                CFtpLog.LogMessage((e.StackTrace), "SendCommand");
                if (raiseerror && (this.ErrorOccured != null))
                {
                    ErrorOccured(this, new CFtpErrorOccuredEventArgs(("Socket error:Command Failed")));
                }
                Close();
            }
        }

        public string GetFileCreateTime(string FullRemoteFilePath)
        {
            string FileDateTime = "";

            try
            {

                this.SendCommand("MDTM " + FullRemoteFilePath, true);

                // A 213 reply carries the time as YYYYMMDDhhmmss, and servers may add a fraction.
                if (m_LastResponse.ResponseCode == 213)
                {
                    //'// Parse responce
                    string Resp = (string)LastResponse.Responses.Peek();

                    //'// Trim 3 digit code
                    Resp = Resp.Substring(4);

                    //'// Remove unneccesary precision
                    if (Resp.IndexOf('.') > 0)
                    {
                        Resp = Resp.Substring(0, 14);
                    }

                    // The digits are split into year (0-4), month (4-6), day (6-8), hour (8-10),
                    // minute (10-12) and second (12 onward).
                    System.DateTime datetime = new DateTime(Convert.ToInt32(Resp.Substring(0, 4)), Convert.ToInt32(Resp.Substring(4, 2)), Convert.ToInt32(Resp.Substring(6, 2)), Convert.ToInt32(Resp.Substring(8, 2)), Convert.ToInt32(Resp.Substring(10, 2)), Convert.ToInt32(Resp.Substring(12)));
                    
                    // The local offset at the current moment is added, not the offset at the
                    // file's time, to turn the server's UTC value into local time.
                    System.TimeSpan ts = System.TimeZone.CurrentTimeZone.GetUtcOffset(System.DateTime.Now);

                    datetime = datetime.Add(ts);

                    FileDateTime = datetime.ToString("yyyy MMM dd HH:mm");
                }
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "GetFileCreateTime(" + FullRemoteFilePath + ")");
            }

            // Returns an empty string when the reply is not 213 or the text cannot be parsed.
            // GetServerTime treats empty as "try another directory".
            return FileDateTime;
        }



        #endregion

        #region "Static members"

        /// <summary>
        /// One lock object shared by every CFtp instance. It serialises the directory-building loop
        /// in UploadFile across the whole process.
        /// </summary>
        static object m_object = new Object();

        #endregion
    }

}
