using System;
using System.Collections;

namespace CFtpLibrary2.Core
{
	#region CFtpStateChangedEventArgs
	/// <summary>
	/// Eventargs which is fired when the FTP state changes
	/// </summary>
	public class CFtpStateChangedEventArgs : EventArgs 
	{
		/// <summary>
		/// The state of the FTP
		/// </summary>
		public enum StateConstants
		{ 
			/// <summary>
			/// The members take their implicit values 0 to 5, so inserting one in the middle shifts
			/// the values after it.
			/// </summary>
			NOTCONNECTED, 
			CONNECTING, 
			CONNECTED, 
			NOTLOGGEDIN, 
			LOGGEDIN, 
			IDLE,
			// Names MELDEMEX uses for the states above; each has the value of the state it means.
			Disconnected = NOTCONNECTED,
			Disconnecting = NOTCONNECTED,
			Logging = CONNECTED,
			LoggingIn = NOTLOGGEDIN,
			Listing = IDLE,
			ListingItems = IDLE,
			Response = IDLE
		};

		//instance variables
		private StateConstants  m_State;
		private string	m_Message;


		// Class Properties --------------------------------
		/// <summary>
		/// The state of the FTP
		/// </summary>
		public StateConstants State
		{ 
			get{ return m_State;} 
		}
		
		/// <summary>
		/// The message
		/// </summary>
		public string Messsage
		{ 
			get{ return m_Message;} 
		}
		
		/// <summary>
		/// Constructor for this class
		/// </summary>
		/// <param name="State">Type of State</param>
		/// <param name="Message">Message which describes the change</param>
    	public CFtpStateChangedEventArgs(StateConstants  State, string Message) 
		{ 
			m_State   = State;
			m_Message = Message;
		}

	}
	#endregion

	#region CFtpErrorOccuredEventArgs
	/// <summary>
	/// Eventargs which is fired when there is an error from FTP.
	/// </summary>
	public class CFtpErrorOccuredEventArgs : EventArgs 
	{
		//instance variables
		private string m_ErrorMessage;

		/// <summary>
		/// The Error Message
		/// </summary>
		public string ErrorMessage
		{ 
			get{ return m_ErrorMessage;} 
		}

		/// <summary>
		/// Constructor for this class
		/// </summary>
		/// <param name="Message">Message which describes the change</param>
    	public CFtpErrorOccuredEventArgs(string Message)
    	{ 
    		// Only the empty string is rejected; a null message passes this check, despite what
    		// the exception text says.
    		if (Message == "")
    		{
    			throw new CFtpException("Message cannot be null");
    		}
    		m_ErrorMessage = Message;
    	}
	}
	#endregion

	#region CFtpResponseEventargs
	/// <summary>
	/// Eventargs which is fired when there is a response from the server
	/// </summary>
	public class CFtpResponseEventargs : EventArgs 
	{
		//instance variables
		private int		m_Code;
		/// <summary>
		/// The queue is kept by reference, so later changes by the sender are seen by handlers.
		/// </summary>
		private Queue	m_Responses;
		
		/// <summary>
		/// Response Code from the server
		/// </summary>
		public int ResponseCode { 
			get{ return m_Code;} 
		}
		
		/// <summary>
		/// The response from the server
		/// </summary>
		public Queue  Responses
		{ 
			get{ return m_Responses;} 
		}  
		
		/// <summary>
		/// Constructor for this class
		/// </summary>
		/// <param name="Code">Code Received</param>
		/// <param name="Responses">Response string queue</param>
    	public CFtpResponseEventargs(int Code, Queue Responses) 
		{
			m_Code      = Code;
			m_Responses = Responses;
		}
	}
	#endregion

	#region CFtpCommandEventargs
	/// <summary>
	/// Eventargs which is fired when there is a command to be sent to the server
	/// </summary>
	public class CFtpCommandEventargs : EventArgs 
	{
		//instance variables
		private string m_Command;
		
		/// <summary>
		/// The outboud command
		/// </summary>
		public string Command
		{ 
			get{ return m_Command;} 
		}  

		/// <summary>
		/// Constructor for this class
		/// </summary>
		/// <param name="Command">Command to be send to the server</param>
    	public CFtpCommandEventargs(string Command)
    	{
    		m_Command = Command;
    	}
	}
	#endregion

	#region CFtpListingCompleteEventArgs
	/// <summary>
	/// Eventargs which is fired when the FTP listing is complete.
	/// </summary>
	public class CFtpListingCompleteEventArgs : EventArgs 
	{
		//instance variables
		private CFtpDirectory m_Directory;
		private string		  m_Message;

		
		/// <summary>
		/// The directory which has being listed
		/// </summary>
		public CFtpDirectory Directory 
		{ 
			get{ return m_Directory;} 
		}
		
		/// <summary>
		/// The listing message
		/// </summary>
		public string Message 
		{ 
			get{ return m_Message;} 
		}
		
		/// <summary>
		/// Constructor for this class
		/// </summary>
		/// <param name="Directory">CFtpDirectory which has being listed</param>
		/// <param name="Message">Text message about the directory listing</param>
    	public CFtpListingCompleteEventArgs(CFtpDirectory  Directory, string Message) 
		{
			// The directory is shared, not copied; handlers see later Refresh calls.
			m_Directory = Directory;
			m_Message   = Message;
		}
	}
	#endregion


	/// <summary>
	/// Eventargs which is fired when there is a download progress (Upload/Download)
	/// </summary>
	public class CFtpFileTransferProgressEventArgs : EventArgs 
	{
		//instance variables
		private long m_TotalBytes;
		private long m_TotalBytesTransfered;
		/// <summary>
		/// This is whatever the sender passes; it is not worked out from the two byte counts here.
		/// </summary>
		private int m_TransferedPercentage;
		
		/// <summary>
		/// Total bytes to be transfefed
		/// </summary>
		public long TotalBytes
		{ 
			get{ return this.m_TotalBytes;} 
		}
		
		/// <summary>
		/// Current number of bytes which has been transferred (download|upload)
		/// </summary>
		public long TotalBytesTransfered 
		{ 
			get{ return this.m_TotalBytesTransfered;} 
		}
		
		/// <summary>
		/// Current percentage which has been transfered
		/// </summary>
		public int TransferedPercentage 
		{ 
			get{ return this.m_TransferedPercentage;} 
		}
		
		/// <summary>
		/// Constructor for this class
		/// </summary>
    	public CFtpFileTransferProgressEventArgs(long Totalbytes, long TotalBytesTransfered, int Transferpercentage) 
		{
			m_TotalBytes			= Totalbytes;
			m_TotalBytesTransfered	= TotalBytesTransfered;
			m_TransferedPercentage	= Transferpercentage;
		}
	}

	#region CFtpAddFileToQueueEventArgs
	/// <summary>
	/// Eventargs which is fired when there is a file to be transferred
	/// </summary>
	public class CFtpAddFileToQueueEventArgs : EventArgs 
	{
		/// <summary>
		/// Type of action
		/// </summary>
		public enum ActionType
		{
			/// <summary>
			/// The values start at 1, so a default ActionType of 0 matches no member.
			/// </summary>
			Download=1, 
			Upload=2,
			DownloadDelete=3,
			DownloadandDelete = DownloadDelete
		};
		
		//instance variables
		private string m_RemotePath;
		private string m_LocalPath;
		private string m_Filename;
		private ActionType   m_Action;
		private string m_Bookmark;
		private long m_Size;
		private long m_Interval;
		private string m_Comment;
		
		/// <summary>
		/// Type of action
		/// </summary>
		public ActionType Action 
		{ 
			get{ return m_Action;} 
		}
		
		/// <summary>
		/// The remote path for the file
		/// </summary>
		public string RemotePath 
		{ 
			get{ return m_RemotePath;} 
		}
		
		/// <summary>
		/// The local path for the file
		/// </summary>
		public string LocalPath 
		{ 
			get{ return m_LocalPath;} 
		}
		
		/// <summary>
		/// Filename of the file
		/// </summary>
		public string Filename 
		{ 
			get{ return m_Filename;} 
		}
		
		/// <summary>
		/// The FTP bookmark for this file transfer
		/// </summary>
		public string Bookmark 
		{ 
			get{ return this.m_Bookmark;} 
		}
		
		/// <summary>
		/// Size of the file
		/// </summary>
		public string Size 
		{ 
			// Returned as text, e.g. 1448193 becomes "1448193".
			get{ return Convert.ToString(this.m_Size);} 
		}

		/// <summary>
		/// Get the interval which can be used to schedule downloads in intervals
		/// </summary>
		public long Interval
		{ 
			get{ return this.m_Interval;} 
		}

		/// <summary>
		/// Get the comments for the transfer
		/// </summary>
		public string Comment
		{ 
			get{ return this.m_Comment;} 
		}

		/// <summary>
		/// Constructor for this class
		/// </summary>
    	public CFtpAddFileToQueueEventArgs(string Bookmark,
								string Remotepath, 
								string Localpath,
								string Filename, 
								long Size,
								ActionType Action,
								string Comment) : this(Bookmark, Remotepath, Localpath, Filename, Size, Action, Comment, 0, false)
		{
		}
		
		/// <summary>
		/// Constructor for this class
		/// </summary>
		public CFtpAddFileToQueueEventArgs(string Bookmark,
								string Remotepath, 
								string Localpath,
								string Filename, 
								long Size,
								ActionType Action,
								string Comment,
								long Interval,
								bool SnapShotAction) 
		{
			m_RemotePath  = Remotepath;
			m_LocalPath	  = Localpath;
			m_Filename	  = Filename;
			m_Action      = Action;
			m_Bookmark    = Bookmark;
			m_Size		  = Size;
			m_Interval    = Interval;
			// SnapShotAction is accepted but not stored.
			m_Comment     = Comment;
		}
	}
	#endregion
}
