/*
 * Cipher choices whose int values are 3, 6 and 10, not consecutive.
 */
namespace CFtpLibrary2.SSHC {
	public enum CipherAlgorithm {
		TripleDES = 3,
		Blowfish  = 6,
		AES128    = 10,
	}
}
