/*
 * Callback given SSH connection info that answers the host-key check with bool.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	public delegate bool HostKeyCheckCallback(SSHConnectionInfo connectionInfo);
}
