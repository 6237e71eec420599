/*
 * Receiver lifecycle states: Ready 0 is the default, then Closed and Error.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	internal enum ReceiverState {
		Ready      = 0,
		Closed     = 1,
		Error      = 2,
	}
}
