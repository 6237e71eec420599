/*
 * Lists the two public-key algorithms supported: DSA and RSA.
 */
using CFtpLibrary2;
using CFtpLibrary2.PKI;


namespace CFtpLibrary2.PKI{
	public enum PublicKeyAlgorithm{
		DSA,
		RSA,
	}
}
