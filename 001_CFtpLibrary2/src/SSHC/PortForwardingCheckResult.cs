/*
 * Struct, copied on assignment, holding permission flag, reason code/message and channel receiver.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	public struct PortForwardingCheckResult {
		public bool allowed;
		public int  reason_code;
		public string reason_message;
		public ISSHChannelEventReceiver channel;
	}
}
