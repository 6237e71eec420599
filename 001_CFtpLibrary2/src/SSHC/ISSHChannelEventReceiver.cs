namespace CFtpLibrary2.SSHC {
	/// <summary>
	/// Channel named by PortForwardingCheckResult. Declaration only: SFTP runs on SSH.NET.
	/// </summary>
	public interface ISSHChannelEventReceiver {
	}
}
