namespace CFtpLibrary2.SSHCV2 {
	/// <summary>
	/// Packet handed to ISSH2PacketHandler. Declaration only: SFTP runs on SSH.NET.
	/// </summary>
	internal class SSH2Packet {
	}
}
