/*
 * Checks data against expected bytes; returns void, so no outcome value.
 */
using System.Security.Cryptography;
using CFtpLibrary2;
using CFtpLibrary2.PKI;


namespace CFtpLibrary2.PKI
{
	public interface IVerifier{
		void Verify(byte[] data, byte[] expected);
	}
}
