/*
 * Channel kinds numbered 0 to 3: session, shell, two forwarding directions.
 */
namespace CFtpLibrary2.SSHC {
	public enum ChannelType {
		Session     = 0,
		Shell       = 1,
		ForwardedLocalToRemote  = 2,
		ForwardedRemoteToLocal  = 3,
	}
}
