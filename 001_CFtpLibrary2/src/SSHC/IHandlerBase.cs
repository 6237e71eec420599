/*
 * Base callbacks for closure and for errors carrying an exception plus message.
 */
using System;
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	internal interface IHandlerBase {
		void OnClosed();
		void OnError(Exception error, string msg);
	}
}
