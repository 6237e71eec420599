/*
 * Protocol version selector; SSH1 is 0, so it is the default value.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	public enum SSHProtocol {
		SSH1  = 0,
		SSH2  = 1,
	}
}
