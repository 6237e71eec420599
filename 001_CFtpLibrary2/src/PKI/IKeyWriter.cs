/*
 * Contract for writing a BigInteger value through an implementation-specific writer.
 */
using System.Security.Cryptography;
using CFtpLibrary2;
using CFtpLibrary2.PKI;


namespace CFtpLibrary2.PKI
{
	public interface IKeyWriter{
		void Write(BigInteger bi);
	}
}
