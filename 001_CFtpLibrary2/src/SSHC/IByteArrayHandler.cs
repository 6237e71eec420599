/*
 * Handler for raw bytes, which arrive as an array slice given by offset and length.
 */
namespace CFtpLibrary2.SSHC {
	internal interface IByteArrayHandler : IHandlerBase {
		void OnData(byte[] data, int offset, int length);
	}
}
