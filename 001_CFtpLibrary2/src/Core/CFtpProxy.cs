using CFtpLibrary2.Common;

namespace CFtpLibrary2.Core
{
	#region CFTPConnectionSettings
	/// <summary>
	/// Class to hold the CFTP connection parameters.
	/// </summary>
	public class CFtpConnectionSettings
	{
		/// <summary>
		/// Connection timeout in seconds.
		/// </summary>
		public int ConnectionTimeout
		{
			// The value is in seconds; the default is 30 and the setter does no range check.
			get{ return this.m_ConnectionTimeout;}
			set{ this.m_ConnectionTimeout = value;}
		}
		
		//Instance variables
		private int m_ConnectionTimeout			= 30;		//TimeOut in seconds

		/// <summary>
		/// Constructor to CFtpConnectionSettings class
		/// </summary>
		public CFtpConnectionSettings()
		{
		}
	}
	#endregion

	#region CFtpProxy
	/// <summary>
	/// Proxy settings for the FTP connection
	/// </summary>
	public class CFtpProxy
	{
		/// <summary>
		/// Host
		/// </summary>
		public string Host
		{
			get{return this.m_Host;}
			set{this.m_Host = value;}
		}

		/// <summary>
		/// Port
		/// </summary>
		public int Port
		{
			get{return this.m_Port;}
			set{this.m_Port = value;}
		}

		/// <summary>
		/// Connect via proxy or not
		/// </summary>
		public bool IsProxyConnection
		{
			get{return m_IsProxyConnection;}
			set{this.m_IsProxyConnection = value;}
		}


		//private variables
		private string m_Host;
		private int	   m_Port;
		private bool   m_IsProxyConnection;

		/// <summary>
		/// Constructor for this class
		/// </summary>
		public CFtpProxy()
		{
			this.m_Host				= "";
			// Defaults to port 21, and proxying is off until IsProxyConnection is set to true.
			this.m_Port				= 21;
			this.m_IsProxyConnection= false;
		}
	}
	#endregion
}
