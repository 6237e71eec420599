/*
 * Contract that turns input bytes into a signature byte array.
 */
using CFtpLibrary2;
using CFtpLibrary2.PKI;


namespace CFtpLibrary2.PKI
{
	public interface ISigner{
		byte[] Sign(byte[] data);
	}
}
