namespace CFtpLibrary2.SSHCV1 {
	/// <summary>
	/// Packet handed to ISSH1PacketHandler. Declaration only: SFTP runs on SSH.NET.
	/// </summary>
	internal class SSH1Packet {
	}
}
