/*
 * Wraps one IFtp connection object, chosen by the server type in the stored details, behind a
 * single client facade. Calls are forwarded to it, and each of its seven events is re-raised to
 * this object's own subscribers with the original sender. Setting FtpDetails builds a new
 * connection object from the new details. Status properties return "", false or 0 when no
 * connection object exists; most other members call through directly.
 */
using CFtpLibrary2.Common;
using CFtpLibrary2.Core;

namespace CFtpLibrary2.FtpClient
{
    public class CFtpMainThread
    {
        /// <summary>
        /// Each event is raised from the matching handler below when the connection object raises
        /// its own.
        /// </summary>
        public event StateChangedEventHandler StateChanged;
        public event ErrorOccuredEventHandler ErrorOccured;
        public event ResponseReceivedEventHandler ResponseReceived;
        public event CommandSentEventHandler CommandSent;
        public event ListingCompleteEventHandler ListingComplete;
        public event FileTransferProgressEventEventHandler FileTransferProgressEvent;
        public event AddFileToQueueEventHandler AddFileToQueue;

        private CFtpLibrary2.Core.IFtp m_Ftp;
        /// <summary>
        /// Holds the details used to pick and configure the connection object; Bookmark reads from
        /// here.
        /// </summary>
        private CFtpLibrary2.Common.CFtpDetails m_FtpDetails;
        public string ServerInformation
        {
            get
            {
                if (this.m_Ftp != null)
                {
                    return this.m_Ftp.ConnectionStatus.ServerInformation;
                }
                return "";
            }
        }
        public bool IsResumeSupported
        {
            get
            {
                return (this.m_Ftp != null && this.m_Ftp.ConnectionStatus.IsResumeSupported);
            }
        }
        public CFtpLibrary2.Common.CFtpDetails FtpDetails
        {
            get
            {
                // Returns the connection object's details; after the setter these are the same
                // object, assigned in CreateFtpInstance.
                return (CFtpLibrary2.Common.CFtpDetails)this.m_Ftp.FtpDetails;
            }
            set
            {
                // Replaces the connection object with a new one built from these details.
                m_FtpDetails = value;
                CreateFtpInstance();
            }
        }
        public string CurrentDirectory
        {
            get
            {
                if (this.m_Ftp != null)
                {
                    return this.m_Ftp.ConnectionStatus.CurrentDirectory;
                }
                return "";
            }
        }
        public bool IsConnected
        {
            get
            {
                return this.m_Ftp != null && this.m_Ftp.IsConnected;
            }
        }
        public bool IsBusy
        {
            get
            {
                return this.m_Ftp != null && this.m_Ftp.IsBusy;
            }
        }
        public void Abort()
        {
            if (this.m_Ftp != null)
            {
                this.m_Ftp.Abort();
            }
        }

        public void Disconnect()
        {
            if (this.m_Ftp != null)
            {
                this.m_Ftp.Disconnect();
            }
        }
        public string Bookmark
        {
            get
            {
                return this.m_FtpDetails.Bookmark;
            }
        }
        public int ConnectionTimeOut
        {
            get
            {
                if (this.m_Ftp != null)
                {
                    return this.m_Ftp.ConnectionSettings.ConnectionTimeout;
                }
                return 0;
            }
            set
            {
                this.m_Ftp.ConnectionSettings.ConnectionTimeout = value;
            }
        }
        public bool IsTransferring
        {
            get
            {
                return this.m_Ftp != null && this.m_Ftp.IsTransferring;
            }
        }
        /// <summary>
        /// When Initiate is true and the connect succeeded, InitDirectory moves to the startup
        /// folder or refreshes the current one.
        /// </summary>
        public bool Connect(bool Initiate)
        {
            bool connected = this.m_Ftp.Connect();
            if (connected && Initiate)
            {
                this.InitDirectory();
            }
            return connected;
        }
        public void ChangeDirectory(string Name, bool ListDirectory)
        {
            // Lists only when the change succeeded and a listing was asked for.
            if (this.m_Ftp.ChangeDirectory(Name, true) && ListDirectory)
            {
                this.m_Ftp.ListCurrentDirectory();
            }
        }
        public bool RecursiveDelete(string Fullpath)
        {
            return this.m_Ftp.RecursiveDeleteFolder(Fullpath);
        }

        public void RefreshCurrentDirectory()
        {
            this.m_Ftp.RefreshCurrentDirectory();
        }
        public bool ConnectionStatusFromServer()
        {
            return this.m_Ftp.ConnectionStatusFromServer();
        }
        public void CreateDirectory(string Name)
        {
            this.m_Ftp.CreateDirectory(Name);
            // Refreshes the listing whether or not the create succeeded.
            this.m_Ftp.RefreshCurrentDirectory();
        }
        public void DeleteFile(string Name)
        {
            this.m_Ftp.DeleteFile(Name);
        }
        
        public void DeleteDirectory(string name)
        {
            this.m_Ftp.DeleteDirectory(name);
        }
        public void RenameFile(string Oldname, string Newname)
        {
            this.m_Ftp.Rename(Oldname, Newname);
        }
        public void GoOneLevelUp()
        {
            // ".." moves to the parent directory and lists it.
            this.ChangeDirectory("..", true);
        }

        public bool GetConnectionTimeOut(bool raiseerror)
        {
            return m_Ftp.GetConnectionTimeOut(raiseerror);
        }

        public void RemoveCache(string path)
        {
            m_Ftp.RemoveCache(path);
        }
        public bool ChangeAttributes(string Permission, string Path)
        {
            // Returns false when no connection object exists, without calling the server.
            return m_Ftp != null && m_Ftp.ChangeFileAttributes(Permission, Path);
        }
        public string GetFileCreateTime(string path)
        {
            if (m_Ftp != null)
                return m_Ftp.GetFileCreateTime(path);
            else
                return "";
        }
        public CFtpMainThread()
        {
            this.m_FtpDetails = new CFtpLibrary2.Common.CFtpDetails();
            this.CreateFtpInstance();
        }
        /// <summary>
        /// Detaches all seven handlers from the current connection object.
        /// </summary>
        ~CFtpMainThread()
        {
            m_Ftp.AddFileToQueue -= m_Ftp_AddFileToQueue;
            m_Ftp.CommandSent -= m_Ftp_CommandSent;
            m_Ftp.ErrorOccured -= m_Ftp_ErrorOccured;
            m_Ftp.FileTransferProgressEvent -= m_Ftp_FileTransferProgressEvent;
            m_Ftp.ListingComplete -= m_Ftp_ListingComplete;
            m_Ftp.ResponseReceived -= m_Ftp_ResponseReceived;
            m_Ftp.StateChanged -= m_Ftp_StateChanged;
        }
        /// <summary>
        /// FTP gives a CFtp and SecureFTP a MeldeMex. Then it passes the details on and subscribes
        /// all seven forwarding handlers.
        /// </summary>
        private void CreateFtpInstance()
        {
            if (this.m_FtpDetails.ServerType == CFtpLibrary2.Core.FtpServerType.FTP)
            {
                this.m_Ftp = new CFtpLibrary2.Ftp.CFtp();
            }
            else
            {
                if (this.m_FtpDetails.ServerType == CFtpLibrary2.Core.FtpServerType.SecureFTP)
                {
                    this.m_Ftp = new CFtpLibrary2.SSH.SFtp.MeldeMex();
                }
            }
            this.m_Ftp.FtpDetails = this.m_FtpDetails;
            this.m_Ftp.AddFileToQueue += new AddFileToQueueEventHandler(m_Ftp_AddFileToQueue);
            this.m_Ftp.CommandSent += new CommandSentEventHandler(m_Ftp_CommandSent);
            this.m_Ftp.ErrorOccured += new ErrorOccuredEventHandler(m_Ftp_ErrorOccured);
            this.m_Ftp.FileTransferProgressEvent += new FileTransferProgressEventEventHandler(m_Ftp_FileTransferProgressEvent);
            this.m_Ftp.ListingComplete += new ListingCompleteEventHandler(m_Ftp_ListingComplete);
            this.m_Ftp.ResponseReceived += new ResponseReceivedEventHandler(m_Ftp_ResponseReceived);
            this.m_Ftp.StateChanged += new StateChangedEventHandler(m_Ftp_StateChanged);
        }
        /// <summary>
        /// With a non-empty Startup path, changes there and lists it; otherwise refreshes the
        /// directory the server started in.
        /// </summary>
        private void InitDirectory()
        {
            string startup = this.m_Ftp.FtpDetails.Startup;
            if (startup != "")
            {
                this.m_Ftp.ChangeDirectory(startup, true);
                this.m_Ftp.ListCurrentDirectory();
                return;
            }
            this.m_Ftp.RefreshCurrentDirectory();
        }
        
        /// <summary>
        /// Each handler checks for subscribers first, since raising an event with none attached
        /// would throw a NullReferenceException.
        /// </summary>
        private void m_Ftp_AddFileToQueue(object sender, CFtpAddFileToQueueEventArgs e)
        {
            if(AddFileToQueue!=null)
            {
                AddFileToQueue(sender, e);
            }

        }
        private void m_Ftp_CommandSent(object sender, CFtpCommandEventargs e)
        {
            if (this.CommandSent != null)
            {
                this.CommandSent(sender, e);
            }
        }
        private void m_Ftp_ErrorOccured(object sender, CFtpErrorOccuredEventArgs e)
        {
            if (this.ErrorOccured != null)
            {
                this.ErrorOccured(sender, e);
            }
        }
        private void m_Ftp_FileTransferProgressEvent(object sender, CFtpFileTransferProgressEventArgs e)
        {
            if (this.FileTransferProgressEvent != null)
            {
                this.FileTransferProgressEvent(sender, e);
            }
        }
        private void m_Ftp_ListingComplete(object sender, CFtpListingCompleteEventArgs e)
        {
            if (this.ListingComplete != null)
            {
                this.ListingComplete(sender, e);
            }
        }
        private void m_Ftp_ResponseReceived(object sender, CFtpResponseEventargs e)
        {
            if (this.ResponseReceived != null)
            {
                this.ResponseReceived(sender, e);
            }
        }
        private void m_Ftp_StateChanged(object sender, CFtpStateChangedEventArgs e)
        {
            if (this.StateChanged != null)
            {
                this.StateChanged(sender, e);
            }
        }
    }
}
