/*
 * Authentication methods with explicit values 2, 3 and 4, not zero-based.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	public enum AuthenticationType {
		PublicKey              = 2,
		Password               = 3,
		KeyboardInteractive    = 4,
	}
}
