/*
 * Contract that calculates a byte-array code over data and exposes an integer Size.
 */
namespace CFtpLibrary2.SSHC {
	internal interface MAC {
		byte[] Calc(byte[] data);
		int Size { get; }
	}
}
