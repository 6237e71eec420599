/*
 * Handler that adds SSH2 packet delivery to the shared close and error callbacks.
 */
using CFtpLibrary2.SSHC;
using CFtpLibrary2.SSHCV2;

namespace CFtpLibrary2.SSHCV2 {
	internal interface ISSH2PacketHandler : CFtpLibrary2.SSHC.IHandlerBase {
		void OnPacket(SSH2Packet packet);
	}
}
