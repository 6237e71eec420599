/*
 * Authentication outcomes with fixed values: Success 0, Failure 1, Prompt 2.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHC {
	public enum AuthenticationResult {
		Success    = 0, 
		Failure    = 1,
		Prompt     = 2,
	}
}
