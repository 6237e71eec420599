/*
 * Wraps one FTP or SFTP client in m_Ftp, chosen from the server type in CFtpDetails. Most
 * operations pass straight through to it, and its events are raised again as this class's own. The
 * class adds snapshot logic: SnapshotSite walks the remote tree with BuildSnapShot and saves it
 * under the bookmark, while DownloadUsingSnapShot loads that saved tree, has Compare check each
 * folder against fresh remote listings, and raises AddFileToQueue for every new or changed file it
 * collects. Those queue entries build up in the shared m_QueueItems field between the compare and
 * the snapshot update. Both snapshot methods report through ErrorOccured plus a final IDLE
 * StateChanged and do not throw.
 */
#region

using System;
using System.IO;
using CFtpLibrary2.Core;
using CFtpLibrary2.Common;
using CFtpLibrary2.Ftp;
using CFtpLibrary2.SSH.SFtp;

#endregion

namespace CFtpLibrary2.FtpClient
{
    public class CFtpTransferThread
    {
        #region EventHandlers
        public event StateChangedEventHandler StateChanged;
        public event ErrorOccuredEventHandler ErrorOccured;
        public event CommandSentEventHandler CommandSent;
        public event ListingCompleteEventHandler ListingComplete;
        public event FileTransferProgressEventEventHandler FileTransferProgressEvent;
        public event AddFileToQueueEventHandler AddFileToQueue;
        /// <summary>
        /// Only this class raises this event, during snapshot walks. The sender is a step label
        /// string such as "1BuildSnapShot", not an object.
        /// </summary>
        public event GettingListEventHandler GettingListInSnapshot;
        #endregion
        
        #region Fields (4) 
        /// <summary>
        /// Holds the details last given to the constructor or the FtpDetails setter. Bookmark and
        /// both snapshot methods read the bookmark from here.
        /// </summary>
        private CFtpDetails m_FtpDetails;
        /// <summary>
        /// The active client. CreateFtpInstance replaces it, and every pass-through method calls
        /// into it.
        /// </summary>
        private IFtp m_Ftp;
        /// <summary>
        /// Collects the queue entries built by AddToQueueItems during a compare.
        /// DownloadUsingSnapShot sets it to null before the compare and again after saving, so
        /// entries never carry over from one successful run to the next.
        /// </summary>
        private CFtpAddFileToQueueEventArgs[] m_QueueItems;

        #endregion Fields 

        #region Properties (5)
        public CFtpDetails FtpDetails
        {
            get
            {
                // Reads the details back from the client instance, not from m_FtpDetails. The two
                // match after the setter has run.
                return (CFtpDetails)this.m_Ftp.FtpDetails;
            }
            set
            {
                // Assigning details builds a new client with freshly attached handlers, so the
                // connection state of the previous instance is not carried over.
                m_FtpDetails = value;
                this.CreateFtpInstance();
            }
        }

        #endregion Properties
        // Methods
        #region Constructors (1) 
        public CFtpTransferThread()
        {
            // Starts with default details so that m_Ftp exists straight after construction, before
            // any details are assigned.
            m_FtpDetails = new CFtpDetails();
            this.CreateFtpInstance();
        }


        #endregion Constructors 
        #region Destructors (1) 
        /// <summary>
        /// Detaches the six handlers that CreateFtpInstance attached to the current m_Ftp.
        /// </summary>
        ~CFtpTransferThread()
        {

            m_Ftp.AddFileToQueue -= m_Ftp_AddFileToQueue;
            m_Ftp.CommandSent -= m_Ftp_CommandSent;
            m_Ftp.ErrorOccured -= m_Ftp_ErrorOccured;
            m_Ftp.FileTransferProgressEvent -= m_Ftp_FileTransferProgressEvent;
            m_Ftp.ListingComplete -= m_Ftp_ListingComplete;
            m_Ftp.StateChanged -= m_Ftp_StateChanged;
        }
        #endregion Destructors 

        #region Methods (21) 

        #region Public Methods (23) 

        /// <summary>
        /// Establishes a connection to the FTP server of the current bookmark.
        /// </summary>
        /// <returns>Whether a connection was successfully established.</returns>
        public bool Connect()
        {
            return m_Ftp.Connect();
        }

        public bool RecursiveDelete(string Fullpath)
        {
           return m_Ftp.RecursiveDeleteFolder(Fullpath);
        }

        public bool UploadFile(string FullLocalFilePath, string FullRemoteDirectoryPath)
        {
           
            return m_Ftp.UploadFile(FullLocalFilePath, FullRemoteDirectoryPath);
        }

        public bool DownloadFile(string FullRemoteFilePath, string FullLocalPath, long TotalBytes, ref string DownloadedFilePath)
        {
            // The transfer action comes from a stored setting. When nothing is stored, the default
            // text "0" is parsed and cast.
            string strTrasferAction = CRegistry.GetSetting("CFTP", "TRANSFERACTION",
                "VALUE", "0");

            // Resume is used only if the stored text does not parse as an integer. Any integer
            // that parses is cast straight to the enum.
            FtpTransferAction objTransferAction = FtpTransferAction.Resume;

            try
            {
                objTransferAction = (FtpTransferAction) int.Parse(strTrasferAction);
            }
            catch
            {
            }

            return m_Ftp.DownloadFile(FullRemoteFilePath, FullLocalPath, TotalBytes, objTransferAction, ref DownloadedFilePath);
        }

        public bool DownloadFolder(string FullRemotePath, string FullLocalPath, string Comment, bool IsManual)
        {
            return m_Ftp.DownloadDirectory(FullRemotePath, FullLocalPath, Comment, IsManual);
        }

        public bool UploadFolder(string FullLocalPath, string FullRemotePath)
        {
            return m_Ftp.UploadDirectory(FullLocalPath, FullRemotePath);
        }

        public bool ChangeDirectory(string Name)
        {
            // This overload always passes true for gotoIdle. The internal snapshot code calls the
            // two-argument form with false.
            return m_Ftp.ChangeDirectory(Name, true);
        }

        public bool ChangeDirectory(string Name, bool gotoIdle)
        {
            return m_Ftp.ChangeDirectory(Name, gotoIdle);
        }

        public string GetServerTime(string Path)
        {
            return m_Ftp.GetServerTime(Path);
        }

        public bool ExplorePath(string FullRemotePath, string FullLocalPath, string Comment)
        {
            return m_Ftp.ExplorePath(FullRemotePath, FullLocalPath, Comment);
        }
        /// <summary>
        /// Creates each missing level of a slash-separated path from the root, one prefix at a
        /// time. initCreated receives the first level this call had to create, so the caller learns
        /// where new folders begin. Example: for "a/b/c" where "/a" exists and "/a/b" does not, it
        /// enters "/a", creates "/a/b" (initCreated = "/a/b"), then creates "/a/b/c", and returns
        /// true. On the first failed creation it stops and returns false, and initCreated keeps
        /// whatever it already held.
        /// </summary>
        public bool CreateDirectory(string Name, ref string initCreated)
        {
            bool DirectoryCreated = true;
            string remoteDir = "";

            string[] subDirs = null;

            subDirs = Name.Split(new char[]{ '/' });

            if (subDirs != null)
            {
                remoteDir = "";
                initCreated = "";
                for(int i=0;i < subDirs.Length;i++)
                {
                    // Empty segments come from a leading slash or doubled slashes and are skipped.
                    // As a result "a/b" and "/a//b" build the same absolute prefixes, and an empty
                    // Name creates nothing and returns true.
                    if (subDirs[i] != "")
                    {
                        remoteDir = remoteDir + "/" + subDirs[i];

                        // A prefix that can be entered is taken as existing. Only prefixes that
                        // cannot be entered are created.
                        if (!m_Ftp.ChangeDirectory(remoteDir, false))
                        {
                            if (!m_Ftp.CreateDirectory(remoteDir))
                            {
                                DirectoryCreated = false;
                                break;
                            }
                            else
                            {
                                if (initCreated == "")
                                    initCreated = remoteDir;
                            }
                        }
                    }
                }
            } 

            return DirectoryCreated;

        }

        public bool DeleteFile(string Name)
        {
            return m_Ftp.DeleteFile(Name);
        }

        /// <summary>
        /// Builds a full snapshot of the remote tree under FullRemoteDirectoryPath and writes it to
        /// the bookmark's snapshot file. Any exception is logged and turned into an ErrorOccured
        /// event, and the method returns false.
        /// </summary>
        public bool SnapshotSite(string FullRemoteDirectoryPath)
        {
            bool isSuccess = false;
            m_Ftp.IsBusy = true;

            string bookmark = m_FtpDetails.Bookmark;

            string successMsg = "Successfully retrieved snapshot for " + bookmark;
            string errorMsg = "Could not retrieve snapshot for " + bookmark;

            bool result = false;

            try
            {
                CFtpSnapShot.GetSnapshotFilePath(bookmark);
                // With isdownloaded true, BuildSnapShot queues no files. This call only records
                // the tree, and an empty local path is enough.
                CFtpSnapShot objSnapshot = this.BuildSnapShot(FullRemoteDirectoryPath, "", true,0);
                result = objSnapshot.SaveToFile(bookmark);
            }
            catch (CFtpException ex)
            {
                CFtpLog.LogMessage(ex.Message, "SnapshotSite");
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "SnapshotSite");
            }

            if (!result)
            {
               // The handlers are called directly with this as sender, so subscribers get the same
               // events the client would raise.
               m_Ftp_ErrorOccured(this, new CFtpErrorOccuredEventArgs(errorMsg));
               successMsg = "";
            }
            else
            {
                isSuccess = true;
            }

            // The IDLE state is raised on success and on failure. On failure its message is empty,
            // because the error was already reported.
            m_Ftp_StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, successMsg));

            return isSuccess;
        }

        public bool DownloadUsingLog(string FullLocalDirectoryPath, string FullRemoteDirectoryPath)
        {
            return m_Ftp.DownloadUsingLog(FullLocalDirectoryPath, FullRemoteDirectoryPath);
        }

        /// <summary>
        /// Compares the saved snapshot with the live server below FullRemoteDirectoryPath, then
        /// queues new or changed files for download and saves the updated snapshot. Steps: load the
        /// snapshot, make sure the folder is in it (adding it from the server if needed), run
        /// Compare to fill m_QueueItems, update the snapshot through
        /// RenameSnsTmpFileAndUpdateSnapshot, raise AddFileToQueue for each entry, and save. It
        /// returns true only if that final save succeeds.
        /// </summary>
        public bool DownloadUsingSnapShot(string FullRemoteDirectoryPath, string FullLocalDirectoryPath, long Interval, string Comment)
        {
            bool isSuccess = false;
            m_Ftp.IsBusy = true;
            CFtpSnapShot objLocalSnapshot = null;
            string bookmark = m_FtpDetails.Bookmark;

            CFtpSnapShot objDirSnapshot = null;

            string successMsg = "Successfully completed exploring server for new updates (" + bookmark + ")";
            string errorMsg = "Could not complete exploring server for new updates (" + bookmark + ")";
            bool result = false;


            
            try
            {
                CFtpLog.LogMessageSnap("-- Preparing to start download using snapshot(" + bookmark + ")", "DownloadUsingSnapShot");

                // Locking on the type object lets only one snapshot download run at a time across
                // all instances in the process. This matters because each run reads and rewrites
                // the snapshot file of its bookmark.
                lock (typeof(CFtpTransferThread))
                {
                    CFtpLog.LogMessageSnap("-- Started download using snapshot(" + bookmark + ")", "DownloadUsingSnapShot");

                    if (CFtpSnapShot.SnapShotExists(bookmark))
                    {
                        CFtpLog.LogMessageSnap("-- Snapshot exist for the bookmark(" + bookmark + ")","DownloadUsingSnapShot");

                        // An empty path means the connection's home directory. That resolved path
                        // is then used for every Find and for the compare.
                        if (FullRemoteDirectoryPath == "")
                        {
                            CFtpLog.LogMessageSnap("-- Switching to home directory (" + bookmark+ ")","DownloadUsingSnapShot");
                            FullRemoteDirectoryPath = m_Ftp.ConnectionStatus.HomeDirectory;
                        }

                        
                        CFtpLog.LogMessageSnap("-- Retrieving local snapshot (" + bookmark+ ")","DownloadUsingSnapShot");
                        objLocalSnapshot = CFtpSnapShot.GetSnapShot(bookmark);

                        CFtpLog.LogMessageSnap("-- Finding folder(" + FullRemoteDirectoryPath + ") in local snapshot (" + bookmark + ")","DownloadUsingSnapShot");

                        // When the folder is missing from the saved snapshot, its hierarchy is
                        // added only if the server lets the client enter it. Otherwise the run
                        // ends with an exception.
                        if (!objLocalSnapshot.Find(FullRemoteDirectoryPath, ref objDirSnapshot))
                        {

                            CFtpLog.LogMessageSnap("-- Could not Find folder(" + FullRemoteDirectoryPath + ") in local snapshot (" + bookmark + ")","DownloadUsingSnapShot");
                            CFtpLog.LogMessageSnap("-- Searching for path(" + FullRemoteDirectoryPath + ") in remote server (" + bookmark + ")","DownloadUsingSnapShot");

                            if (this.ChangeDirectory(FullRemoteDirectoryPath, false))
                            {
                                CFtpLog.LogMessageSnap("-- Found path(" + FullRemoteDirectoryPath + ") in remote server (" + bookmark + ")","DownloadUsingSnapShot");
                                CFtpLog.LogMessageSnap("-- Building hierarchy in (" + FullRemoteDirectoryPath + ") in Local Snapshot (" + bookmark + ")","DownloadUsingSnapShot");

                                
                                objLocalSnapshot.BuildSnapshotHierarchy(FullRemoteDirectoryPath);
                            }
                            else
                            {
                                CFtpLog.LogMessageSnap("-- Could not find path(" + FullRemoteDirectoryPath + ") in remote server (" + bookmark + ")","DownloadUsingSnapShot");
                                throw (new Exception("could not explore " + FullRemoteDirectoryPath));
                            }
                        }
                        else
                        {
                            CFtpLog.LogMessageSnap("-- Found folder(" + FullRemoteDirectoryPath + ") in local snapshot (" + bookmark + ")","DownloadUsingSnapShot");
                        }

                        // The folder is looked up a second time so that objDirSnapshot points into
                        // the hierarchy that was just built.
                        if (objLocalSnapshot.Find(FullRemoteDirectoryPath, ref objDirSnapshot))
                        {
                            m_QueueItems = null;
                            CFtpLog.LogMessageSnap("-- Checking for any updates in the path(" + objDirSnapshot.Directory.Fullpath + ") in remote server (" + bookmark + ")","DownloadUsingSnapShot");

                            // Compare adds entries to m_QueueItems through AddToQueueItems as it
                            // goes, and also changes the snapshot tree in place.
                            if (this.CheckForUpdates(ref objDirSnapshot, FullLocalDirectoryPath, Interval, Comment))
                            {
                                // Both the snapshot and the queue are passed by reference, so this
                                // call may replace either one before they are used below.
                                if (CFtpSnapShot.RenameSnsTmpFileAndUpdateSnapshot(bookmark, ref objLocalSnapshot, ref m_QueueItems))
                                {
                                    if (m_QueueItems != null && m_QueueItems.Length > 0)
                                    {
                                        foreach (CFtpAddFileToQueueEventArgs item in m_QueueItems)
                                        {
                                            // Local folders are created in advance only for
                                            // download entries, and only when Comment is not
                                            // numeric. Entries with a numeric Comment are queued
                                            // without creating the folder.
                                            if ((item.Action == CFtpAddFileToQueueEventArgs.ActionType.Download) &&
                                                (!Directory.Exists(item.LocalPath)) && (!Microsoft.VisualBasic.Information.IsNumeric(Comment)))
                                            {
                                                Directory.CreateDirectory(item.LocalPath);
                                            }

                                            this.m_Ftp_AddFileToQueue(this, item);
                                        }
                                    }
                                    
                                    // result only becomes true here. If the snapshot update
                                    // returns false, the queue is not raised and the run is
                                    // reported as failed.
                                    result = objLocalSnapshot.SaveToFile(bookmark);
                                    m_QueueItems = null;
                                }
                            }
                        }
                        else
                        {
                            CFtpLog.LogMessageSnap("-- Could not find path(" + FullRemoteDirectoryPath + ") in remote server (" + bookmark + ") even after building","DownloadUsingSnapShot" );
                            throw (new Exception("could not explore " + FullRemoteDirectoryPath));
                        }
                    }
                    else
                    {
                        CFtpLog.LogMessageSnap("-- Stopped download using snapshot as snapshot does not exist(" + bookmark+ ")", "DownloadUsingSnapShot");
                        throw new CFtpException("Snapshot file does not exist");
                    }
                }

            }
            catch (CFtpException ex)
            {
                // Only CFtpException messages are added to the reported error. Example: a missing
                // snapshot file gives "Could not complete exploring server for new updates
                // (bookmark)-Snapshot file does not exist". Other exceptions are only logged, and
                // the message stays generic.
                errorMsg = errorMsg + "-" + ex.Message;
                CFtpLog.LogMessage(ex.Message, "DownloadUsingSnapShot");
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, "DownloadUsingSnapShot");
            }

            if (!result)
            {
                m_Ftp_ErrorOccured(this, new CFtpErrorOccuredEventArgs(errorMsg));
                successMsg = "";
            }
            else
            {
                isSuccess = true;
            }

            m_Ftp_StateChanged(this, new CFtpStateChangedEventArgs(CFtpStateChangedEventArgs.StateConstants.IDLE, successMsg));

            return isSuccess;

        }

        /// <summary>
        /// Compares Snapshot.
        /// </summary>
        /// <param name="Snapshot">snapshot object.</param>
        /// <param name="FullLocalPath">The full path to the local path.</param>
        /// <returns>Always true once the comparison has completed.</returns>
        private bool CheckForUpdates(ref CFtpSnapShot SnapShot, 
            string FullLocalPath,
            long Interval,
            string Comment)
        {
            this.Compare(ref SnapShot, FullLocalPath, Interval, Comment);
            return true;
        }

        /// <summary>
        /// Each forwarder re-raises the client's event with the client's own sender. The null check
        /// means an event with no subscribers is skipped.
        /// </summary>
        void m_Ftp_AddFileToQueue(object sender, CFtpAddFileToQueueEventArgs e)
        {
            if (AddFileToQueue != null)
                AddFileToQueue(sender, e);
        }

        /// <summary>
        /// The sender here is a step label string, passed through unchanged.
        /// </summary>
        void m_Ftp_GettingListInSnapshot(object sender, string Message)
        {
            if (GettingListInSnapshot != null)
                GettingListInSnapshot(sender, Message);
        }

        void m_Ftp_CommandSent(object sender, CFtpCommandEventargs e)
        {
            if (CommandSent != null)
                CommandSent(sender, e);
        }

        void m_Ftp_ErrorOccured(object sender, CFtpErrorOccuredEventArgs e)
        {
            if (ErrorOccured != null)
                ErrorOccured(sender, e);
        }

        void m_Ftp_FileTransferProgressEvent(object sender, CFtpFileTransferProgressEventArgs e)
        {
            if (this.FileTransferProgressEvent != null)
                this.FileTransferProgressEvent(sender, e);
        }

        void m_Ftp_ListingComplete(object sender, CFtpListingCompleteEventArgs e)
        {
            if (ListingComplete != null)
                ListingComplete(sender, e);
        }

        void m_Ftp_StateChanged(object sender, CFtpStateChangedEventArgs e)
        {
            if (this.StateChanged != null)
                StateChanged(sender, e);
        }
        #endregion Public Methods 
        #region Private Methods (8) 

        /// <summary>
        /// Builds the client for the current server type and hands it m_FtpDetails. Both the
        /// constructor and the FtpDetails setter go through here. The six handlers attached below
        /// are the same ones the destructor detaches. GettingListInSnapshot is not attached,
        /// because only this class raises it.
        /// </summary>
        private void CreateFtpInstance()
        {
            if (m_FtpDetails.ServerType == FtpServerType.FTP)
            {
                m_Ftp = new CFtp();
            }
            else if (m_FtpDetails.ServerType == FtpServerType.SecureFTP)
            {
                m_Ftp = new MeldeMex();
            }
            // The instance is given the very details object held in m_FtpDetails, which is why the
            // FtpDetails getter can read it back from m_Ftp.
            m_Ftp.FtpDetails = m_FtpDetails;

            m_Ftp.AddFileToQueue += m_Ftp_AddFileToQueue;
            m_Ftp.CommandSent += m_Ftp_CommandSent;
            m_Ftp.ErrorOccured += m_Ftp_ErrorOccured;
            m_Ftp.FileTransferProgressEvent += m_Ftp_FileTransferProgressEvent;
            m_Ftp.ListingComplete += m_Ftp_ListingComplete;
            m_Ftp.StateChanged += m_Ftp_StateChanged;
        }

        /// <summary>
        /// Builds the snapshot from remote path
        /// </summary>
        /// <param name="FullRemotePath">The path of the remote directory.</param>
        /// <param name="FullLocalPath">The path of the local directory.</param>
        /// <param name="isdownloaded">Is downloaded</param>
        /// <returns>The constructed snapshot.</returns>
        private CFtpSnapShot BuildSnapShot(string FullRemotePath, string FullLocalPath, bool isdownloaded, long Interval)
        {
            // Builds a snapshot node for one remote folder, then calls itself for each subfolder
            // the listing returns, so the result mirrors the whole tree below FullRemotePath. When
            // isdownloaded is false, each listed file is also added to m_QueueItems with an empty
            // comment.
            CFtpSnapShot objSnapshot = new CFtpSnapShot();
            CFtpDirectory dir;

            // Trailing slashes are removed before the home-directory check. Example: "/pub/"
            // becomes "/pub", and "/" becomes "", which is then replaced by the home directory.
            if (FullRemotePath.EndsWith("/"))
            {
                FullRemotePath = FullRemotePath.TrimEnd(new char[] { '/' });
            }

            if (FullRemotePath == "")
            {
                FullRemotePath = m_Ftp.ConnectionStatus.HomeDirectory;
            }

            if (!this.ChangeDirectory(FullRemotePath, false))
            {
                // Waits 30 seconds, reconnects and retries once, as Compare does. A folder that
                // still cannot be entered throws, which ends the snapshot.
                m_Ftp_GettingListInSnapshot("1BuildSnapShot", "Ftp Disconnected please wait to connect again");
                System.Threading.Thread.Sleep(30000);
                m_Ftp_GettingListInSnapshot("2BuildSnapShot", "Connecting to Ftp please wait..");
                m_Ftp.Connect();
                m_Ftp_GettingListInSnapshot("3BuildSnapShot", "Connected");

                if (!this.ChangeDirectory(FullRemotePath, false))
                    throw new CFtpException("Could not open directory [" + FullRemotePath + "]");
            }
    
            dir = null;

            m_Ftp_GettingListInSnapshot("4Download Using Snapshot", "Directory " + FullRemotePath);

            if (!m_Ftp.GetList(ref dir, isdownloaded))
            {
                // Same single retry for the listing. The attempt re-enters the folder first,
                // because reconnecting resets the working directory.
                m_Ftp_GettingListInSnapshot("1BuildSnapShot", "Ftp Disconnected please wait to connect again");
                System.Threading.Thread.Sleep(30000);
                m_Ftp_GettingListInSnapshot("2BuildSnapShot", "Connecting to Ftp please wait..");
                m_Ftp.Connect();
                m_Ftp_GettingListInSnapshot("3BuildSnapShot", "Connected");

                if (!this.ChangeDirectory(FullRemotePath, false) || !m_Ftp.GetList(ref dir, isdownloaded))
                    throw new CFtpException("Could not list directory [" + FullRemotePath + "]");
            }

            // Files are queued only when isdownloaded is false. SnapshotSite passes true, so it
            // queues nothing.
            if(isdownloaded == false && dir.Files != null)
            {
                foreach(CFtpLibrary2.Core.FtpItemInfo file in dir.Files)
                {
                    AddToQueueItems(dir, file, FullLocalPath, Interval, "");
                }
            }
            

            objSnapshot.Directory = dir;

            if (dir.SubDirectories != null)
            {
                foreach (CFtpLibrary2.Core.FtpItemInfo iteminfo in dir.SubDirectories)
                {
                    // Subfolders use the full path from the listing, so each recursive call starts
                    // by entering that folder on its own.
                    objSnapshot.AddSubDirectory(this.BuildSnapShot(iteminfo.Fullpath, FullLocalPath, isdownloaded, Interval));
                }
            }
            return objSnapshot;
        }

        /// <summary>
        /// Performs a recursive comparison for changes between a remote directory structure and the 
        /// current folder on the harddisk.
        /// </summary>
        /// <param name="Snapshot">The status of the remote directory structure.</param>
        /// <param name="FullLocalPath">The path of the local parent directory.</param>
        private void Compare(ref CFtpSnapShot Snapshot, 
            string FullLocalPath,
            long Interval,
            string Comment)
        {
            // Brings one snapshot node up to date with the server's current listing of the same
            // folder, then calls itself for each subfolder. New files, and existing files whose
            // timestamp or size differs or which are not marked downloaded, are queued through
            // AddToQueueItems. Entries the server no longer lists are removed from the snapshot.
            FtpItemInfo Fileitem, Snapshotitem;
            int i, j;
            bool newitem;
            CFtpSnapShot tmpsnapshot;

            CFtpDirectory dir = null;

            string currentfolder = Snapshot.Directory.Fullpath;

            if (currentfolder.EndsWith("/"))
            {
                currentfolder = currentfolder.TrimEnd(new char[] { '/' });
            }
            
            // Unlike BuildSnapShot, an empty path here means the root "/", not the home directory.
            if (currentfolder == "")
            {
                //User is in Root directory and remote server returns home dir
                currentfolder = "/";
            }

            CFtpLog.LogMessageSnap("-- Started Comparing path(" + currentfolder + ") with remote server (" + this.Bookmark + ")", "Compare");
            CFtpLog.LogMessageSnap("-- Retrieveing path(" + currentfolder + ") from remote server (" + this.Bookmark + ")", "Compare");

            // Like BuildSnapShot, Compare retries only once after 30 seconds and then throws.
            // The exception ends the whole DownloadUsingSnapShot run.
            if (!this.ChangeDirectory(currentfolder, false))
            {
                m_Ftp_GettingListInSnapshot("1Download Using Snapshot", "Ftp Disconnected please wait to connect again");
                System.Threading.Thread.Sleep(30000);
                m_Ftp_GettingListInSnapshot("2DownloadUsing Snapshot", "Connecting to Ftp please wait..");
                m_Ftp.Connect();
                m_Ftp_GettingListInSnapshot("3DownloadUsing Snapshot", "Connected");

                if (!this.ChangeDirectory(currentfolder, false))
                    throw new CFtpException("Could not open directory [" + currentfolder + "]");
            }

            dir = null;
            m_Ftp_GettingListInSnapshot("4Download Using Snapshot", "Directory " + currentfolder);

            // A failed listing also gets one reconnect after 30 seconds. The folder is entered
            // again before listing, and if either step fails the run ends.
            if (!m_Ftp.GetList(ref dir))
            {
                m_Ftp_GettingListInSnapshot("1Download Using Snapshot", "Ftp Disconnected please wait to connect again");
                System.Threading.Thread.Sleep(30000);
                m_Ftp_GettingListInSnapshot("2DownloadUsing Snapshot", "Connecting to Ftp please wait..");
                m_Ftp.Connect();
                m_Ftp_GettingListInSnapshot("3DownloadUsing Snapshot", "Connected");
                
                if (this.ChangeDirectory(currentfolder, false))
                {
                    if (!m_Ftp.GetList(ref dir))
                    {
                        throw new CFtpException("Failed to get directory listing.");
                    }
                }
                else
                {
                    throw new CFtpException("Could not open directory [" + currentfolder + "]");
                }
            }

            CFtpLog.LogMessageSnap("-- Retrieved path(" + dir.Fullpath + ") details from remote server (" + this.Bookmark + ")", "Compare");
            
            if (dir.Files != null)
            {
                CFtpLog.LogMessageSnap("-- " + dir.Files.Length + " files exists in dir (" + dir.Fullpath + ") retrieved from remote server (" + this.Bookmark + ")", "Compare");
                CFtpLog.LogMessageSnap("-- Comparing " + dir.Files.Length + " files exist in dir (" + dir.Fullpath + ") retrieved from remote server with local snapshot (" + this.Bookmark + ")", "Compare");

                for (i = 0; i <= dir.Files.Length - 1; i++)
                {
                    newitem = false;
                    Fileitem = (FtpItemInfo)dir.Files.GetValue(i);
                    CFtpLog.LogMessageSnap("-- Checking whether " + i + " file(" + Fileitem.Fullpath + ") exist in local snapshot (" + this.Bookmark + ")", "Compare");
                    CFtpLog.LogMessageSnap("-- Remote:" +  Fileitem.Fullpath + "\t" + Fileitem.Size + "\t" + Fileitem.Timestamp, "Compare");

                    // Snapshot entries are matched to remote files by name within the same folder.
                    j = Snapshot.Directory.GetFileIndex(Fileitem.Name);

                    if (j == -1)
                    {
                        //item does not exist
                        CFtpLog.LogMessageSnap("-- " + i + " file(" + Fileitem.Fullpath + ") does not exist in local snapshot (" + this.Bookmark + ")", "Compare");

                        Fileitem.IsSnapShotDownloaded = false;
                        Snapshot.Directory.AddFile(Fileitem);
                        newitem = true;

                    }
                    else
                    {
                        //item exists
                        Snapshotitem = (FtpItemInfo)Snapshot.Directory.Files.GetValue(j);
                        CFtpLog.LogMessageSnap("-- " + i + " file(" + Fileitem.Fullpath + ") exists in local snapshot (" + this.Bookmark + ")", "Compare");
                        CFtpLog.LogMessageSnap("-- Local :" + Snapshotitem.Fullpath + "\t" + Snapshotitem.Size + "\t" + Snapshotitem.Timestamp + "\t" + Snapshotitem.IsSnapShotDownloaded, "Compare");

                        // Timestamps are compared without regard to case. Example: a saved entry
                        // "Jan 1 10:00", 500 bytes, downloaded, against a remote "JAN 1 10:00",
                        // 500 bytes, is unchanged and not queued. A size of 600 would queue it.
                        if (Snapshotitem.Timestamp.ToUpper() != Fileitem.Timestamp.ToUpper() || Snapshotitem.Size != Fileitem.Size ||
                             !Snapshotitem.IsSnapShotDownloaded)
                        {
                            newitem = true;
                            
                            // A saved entry with no timestamp and size 0 is queued only if it is
                            // not marked downloaded. A downloaded placeholder therefore picks up
                            // the remote details below without being fetched again.
                            if (Snapshotitem.Timestamp == "" && Snapshotitem.Size == 0)
                                    newitem = !Snapshotitem.IsSnapShotDownloaded;

                            // The saved downloaded flag is kept while the remote timestamp, size
                            // and permission are copied in. After this, the next compare sees the
                            // file as unchanged unless the server changes it again.
                            Snapshot.Directory.SetFileStatus(j, Snapshotitem.IsSnapShotDownloaded, Fileitem.Timestamp, Fileitem.Size,
                                Fileitem.Permission);

                        }
                    }

                    if (newitem)
                    {
                        CFtpLog.LogMessageSnap("-- Adding(" + Fileitem.Fullpath + ") to queue ", "Compare");
                        //will set action for file item

                        AddToQueueItems(Snapshot.Directory, Fileitem, FullLocalPath, Interval, Comment);
                    }
                }
            }
            else
            {
                 CFtpLog.LogMessageSnap("-- No files exists in dir (" + dir.Fullpath + ") retrieved from remote server (" + this.Bookmark + ")", "Compare");
            }

            // check for deleted files
            if (Snapshot.Directory.Files !=  null)
            {
                 // Walks from the last index down, so a removal at i can only shift entries that
                 // have already been checked.
                 for (i = Snapshot.Directory.Files.Length - 1; i >= 0; i += -1)
                 {
                      Fileitem = (FtpItemInfo)Snapshot.Directory.Files.GetValue(i);
                      j = dir.GetFileIndex(Fileitem.Name);

                      if (j == -1)
                      {
                          CFtpLog.LogMessageSnap("-- deleting file from local snapshot (" + this.Bookmark + "):" + Fileitem.Fullpath + "\t" + Fileitem.Size + "\t" + Fileitem.Timestamp + "\t" + Fileitem.IsSnapShotDownloaded , "Compare");
                          Snapshot.Directory.RemoveFile(i);
                      }
                 }
            }
            // Directories
            if (dir.SubDirectories != null)

            { 
                CFtpLog.LogMessageSnap("-- " + dir.SubDirectories.Length  + " folders exists in dir (" + dir.Fullpath + ") retrieved from remote server (" + this.Bookmark + ")", "Compare");

                // New remote subfolders are added to the snapshot's hierarchy here. Their files
                // are picked up when the recursive compare below reaches them.
                for (i = 0; i <= dir.SubDirectories.Length - 1; i++)
                {
                    newitem = false;
                    Fileitem = (FtpItemInfo)dir.SubDirectories.GetValue(i);
                    j = Snapshot.Directory.GetDirectoryIndex(Fileitem.Name);

                    if (j == -1)
                    {
                        //item does not exist
                        CFtpLog.LogMessageSnap("-- " + i  + " folder(" + Fileitem.Fullpath + ") does not exist in local snapshot (" + this.Bookmark + ")", "Compare");

                        // The folder item itself is marked as downloaded. It is the files inside
                        // it that get compared later.
                        Fileitem.IsSnapShotDownloaded = true;

                        CFtpLog.LogMessageSnap("-- Building hierarchy (" + Fileitem.Fullpath + ") in local snapshot (" + this.Bookmark + ")", "Compare");

                        Snapshot.BuildSnapshotHierarchy(Fileitem.Fullpath);
                    }
                    else
                    {
                        CFtpLog.LogMessageSnap("-- " + i + " folder(" + Fileitem.Fullpath + ") exists in local snapshot (" + this.Bookmark + ")", "Compare");
                    }
                }
            }
            else
            {
                CFtpLog.LogMessageSnap("-- No sub directories exists in dir (" + dir.Fullpath + ") retrieved from remote server (" + this.Bookmark + ")", "Compare");
            }
            
            if (Snapshot.Directory.SubDirectories != null)
            {
                // Removes each subfolder the server no longer lists, both from the directory's
                // list and from the snapshot's folder list at the same index. This keeps the two
                // lists aligned for the recursion below.
                for(i = Snapshot.Directory.SubDirectories.Length -1; i >= 0; i--)
                {
                    Fileitem = (FtpItemInfo)Snapshot.Directory.SubDirectories.GetValue(i);

                    j = dir.GetDirectoryIndex(Fileitem.Name);

                    if (j == -1)
                    {
                        CFtpLog.LogMessageSnap("-- deleting directory from local snapshot (" + this.Bookmark + "):" + Fileitem.Fullpath, "Compare");
                        Snapshot.Directory.RemoveDirectory(i);
                        Snapshot.RemoveSnapshotFromFoldersList(i);
                    }
                }
            }

            dir = null;

            // Recursion pairs Directory.SubDirectories[i] with SubDirectories[i] by index, so it
            // depends on the two lists staying aligned as above.
            if (Snapshot.Directory.SubDirectories != null)
            {
                for (i = 0; i <= Snapshot.Directory.SubDirectories.Length - 1; i++)
                {
                    Fileitem = (FtpItemInfo)Snapshot.Directory.SubDirectories.GetValue(i);

                    tmpsnapshot = Snapshot.SubDirectories[i];

                    this.Compare(ref tmpsnapshot, FullLocalPath, Interval, Comment);
                }
            }
        }

        /// <summary>
        /// Creates one download entry that carries the bookmark, the remote folder, the local path,
        /// the file name and size, the comment and the interval. The entry is appended to
        /// m_QueueItems, which may start out null.
        /// </summary>
        private void AddToQueueItems(CFtpDirectory Directory, FtpItemInfo Fileitem, string FullLocalPath,
            long Interval,
            string Comment)
        {
            CFtpAddFileToQueueEventArgs objQueueitem = new
                CFtpAddFileToQueueEventArgs(this.m_FtpDetails.Bookmark, 
                                            Directory.Fullpath, 
                                            FullLocalPath,
                                            Fileitem.Name, 
                                            Fileitem.Size, 
                                            CFtpAddFileToQueueEventArgs.ActionType.Download,
                                            Comment,
                                            Interval,
                                            true);

            m_QueueItems = CArray.AddToArray(m_QueueItems, objQueueitem);
        }

        #endregion Private Methods 

        #endregion Methods 


        #region Properties (8) 

        /// <summary>
        /// Gets a value indicating whether a connection to an FTP server has successfully been established.
        /// </summary>
        public bool IsConnected
        {
            // IsConnected, IsBusy and IsTransferring all return false when no client exists,
            // instead of throwing.
            get { return (m_Ftp != null && m_Ftp.IsConnected); }
        }

        public bool IsBusy
        {
            get { return (m_Ftp != null && m_Ftp.IsBusy); }
        }

        public void Abort()
        {
            if (m_Ftp != null)
                m_Ftp.Abort();
        }
        public void Disconnect()
        {
            if (m_Ftp != null)
                m_Ftp.Disconnect();
        }
        /// <summary>
        /// Gets the current FTP bookmark.
        /// </summary>
        public string Bookmark
        {
            get
            {
                return m_FtpDetails.Bookmark;
            }
        }

        /// <summary>
        /// Gets or sets the connection time out.
        /// </summary>
        public int ConnectionTimeOut
        {
            get
            {
                // Returns 0 when no client exists. The setter below writes to the client without
                // checking for one.
                if (m_Ftp != null)
                    return m_Ftp.ConnectionSettings.ConnectionTimeout;
                else
                    return 0;
            }
            set
            {
                m_Ftp.ConnectionSettings.ConnectionTimeout = value;
            }
        }

        public bool IsTransferring
        {
            get
            {
                return m_Ftp != null && m_Ftp.IsTransferring;
            }
        }

        #endregion Properties 

        #region Public Methods (2) 

        public string GetFileCreatedTime(string RemotePath, bool Downloaded)
        {
            // Both time lookups return an empty string when no client exists.
            if (m_Ftp != null)
                return m_Ftp.GetFileCreatedTime(RemotePath, Downloaded);
            else
                return "";
        }

        public string GetFileCreateTime(string path)
        {
            if (m_Ftp != null)
                return m_Ftp.GetFileCreateTime(path);
            else
                return "";
        }

        #endregion Public Methods 
    }
}
