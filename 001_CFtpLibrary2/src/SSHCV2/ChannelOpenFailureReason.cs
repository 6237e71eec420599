/*
 * SSH channel-open failure reasons using the protocol's standard codes 1 to 4.
 */
namespace CFtpLibrary2.SSHCV2 {
	public enum ChannelOpenFailureReason {
		SSH_OPEN_ADMINISTRATIVELY_PROHIBITED = 1,
		SSH_OPEN_CONNECT_FAILED = 2,
		SSH_OPEN_UNKNOWN_CHANNEL_TYPE = 3,
		SSH_OPEN_RESOURCE_SHORTAGE = 4,
	}
}
