namespace CFtpLibrary2.Core
{
    /// <summary>
    /// State of one connection, written by the IFtp that owns it.
    /// </summary>
    public class CFtpConnectionStatus : IFtpConnectionStatus
    {
        public string CurrentDirectory { get; set; } = "";
        public string HomeDirectory { get; set; } = "";
        public string IPAddress { get; set; } = "";
        public bool IsConnected { get; set; }
        public bool IsResumeSupported { get; set; }
        public string ServerInformation { get; set; } = "";
    }
}
