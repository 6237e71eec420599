namespace CFtpLibrary2.Core
{
    /// <summary>
    /// What a download does when the local file exists. The values are the ones MELDEMEX
    /// stores in CFTP\TRANSFERACTION\VALUE.
    /// </summary>
    public enum FtpTransferAction
    {
        Resume = 0,
        Rename = 1,
        Overwrite = 2
    }

    /// <summary>
    /// The values are the ones MELDEMEX stores in the bookmark's SERVERTYPE.
    /// </summary>
    public enum FtpServerType
    {
        FTP = 0,
        SecureFTP = 1
    }

    /// <summary>
    /// Data connection mode; CFTP\PASV\VALUE "1" selects Pasv.
    /// </summary>
    public enum FtpTransferMode
    {
        Active = 0,
        Pasv = 1
    }
}
