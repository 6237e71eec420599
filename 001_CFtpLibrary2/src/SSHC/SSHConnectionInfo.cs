namespace CFtpLibrary2.SSHC {
	/// <summary>
	/// Connection details handed to HostKeyCheckCallback. Declaration only: SFTP runs on SSH.NET.
	/// </summary>
	public class SSHConnectionInfo {
	}
}
