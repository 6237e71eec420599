using System;

namespace CFtpLibrary2.Core
{
	///<summary>
	/// <para>Exception raised by the FTP library.</para>
	///</summary>
	public class CFtpException : Exception 
	{

		///<summary>
		/// Create a new exception with the given message
		///</summary>
		public CFtpException(string message) : base(message) 
		{
		}

	}
}
