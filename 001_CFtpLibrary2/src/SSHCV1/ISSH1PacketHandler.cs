/*
 * Handler that adds SSH1 packet delivery to the shared close and error callbacks.
 */
using CFtpLibrary2.SSHC;

namespace CFtpLibrary2.SSHCV1 {
	internal interface ISSH1PacketHandler : CFtpLibrary2.SSHC.IHandlerBase {
		void OnPacket(SSH1Packet packet);
	}
}
