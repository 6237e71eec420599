/*
 * Single MAC choice, HMACSHA1, with value 0 as the enum default.
 */
namespace CFtpLibrary2.SSHC {
	public enum MACAlgorithm {
		HMACSHA1 = 0,
	}
}
