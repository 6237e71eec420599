/*
 * Loads one bookmark's connection settings through CRegistry.GetSetting into the properties an
 * IFtp reads. Any value that is missing or does not parse keeps its fixed default. The
 * parameterless constructor keeps every default as declared.
 */
using System;
using CFtpLibrary2.Core;

namespace CFtpLibrary2.Common
{
    /// <summary>
    /// One site: the bookmark's settings as MELDEMEX's Site Manager stores them (app "CFTP",
    /// section = bookmark) and the global firewall settings (CFTP\PASV, CFTP\PROXY).
    /// </summary>
    public class CFtpDetails : IFtpDetails
    {
        public string Bookmark { get; set; } = "";
        public string Host { get; set; } = "";
        public int Port { get; set; } = 21;
        public string Username { get; set; } = "";
        public string Password { get; set; } = "";
        public string Startup { get; set; } = "";
        public CFtpProxy Proxy { get; set; } = new CFtpProxy();
        public FtpTransferMode TransferMode { get; set; } = FtpTransferMode.Active;
        public FtpServerType ServerType { get; set; } = FtpServerType.FTP;
        public bool IsEncrypt { get; set; }
        public bool IsDecrypt { get; set; }
        /// <summary>
        /// The file password as stored, still encrypted; MELDEMEX decrypts it itself.
        /// </summary>
        public string EncOrDecPassword { get; set; } = "";

        public CFtpDetails()
        {
        }

        /// <summary>
        /// Every value comes from the bookmark's own section except PASV and PROXY. Those come from
        /// shared sections, so all bookmarks use the same values for them.
        /// </summary>
        public CFtpDetails(string Bookmark)
        {
            this.Bookmark = Bookmark;
            Host = CRegistry.GetSetting("CFTP", Bookmark, "HOST", "");
            int port;
            // An unparseable port such as "abc" leaves Port at 21.
            if (int.TryParse(CRegistry.GetSetting("CFTP", Bookmark, "PORT", "21"), out port))
            {
                Port = port;
            }
            Username = CRegistry.GetSetting("CFTP", Bookmark, "USERNAME", "");
            string password = CRegistry.GetSetting("CFTP", Bookmark, "PASSWORD", "");
            // The stored text and the result share one variable. A value Decrypt cannot read
            // becomes "" instead of throwing.
            CCryptography.Decrypt(password, ref password);
            Password = password;
            // Anonymous login, with "TRUE" in any letter case, replaces the username and stored
            // password read above.
            if (string.Equals(CRegistry.GetSetting("CFTP", Bookmark, "ISANONYMOUS", "FALSE"), "TRUE", StringComparison.OrdinalIgnoreCase))
            {
                Username = "anonymous";
                Password = "anonymous@";
            }
            Startup = CRegistry.GetSetting("CFTP", Bookmark, "STARTUP", "");
            // Only the exact value "1" selects SFTP; any other value, including an absent one,
            // means plain FTP.
            ServerType = CRegistry.GetSetting("CFTP", Bookmark, "SERVERTYPE", "0") == "1" ? FtpServerType.SecureFTP : FtpServerType.FTP;
            // The comparison ignores case, so "true" and "TRUE" both turn the flag on.
            IsEncrypt = string.Equals(CRegistry.GetSetting("CFTP", Bookmark, "ENCRYPT", "False"), "True", StringComparison.OrdinalIgnoreCase);
            IsDecrypt = string.Equals(CRegistry.GetSetting("CFTP", Bookmark, "DECRYPT", "False"), "True", StringComparison.OrdinalIgnoreCase);
            EncOrDecPassword = CRegistry.GetSetting("CFTP", Bookmark, "ENCORDECPASS", "");

            TransferMode = CRegistry.GetSetting("CFTP", "PASV", "VALUE", "0") == "1" ? FtpTransferMode.Pasv : FtpTransferMode.Active;
            Proxy.IsProxyConnection = CRegistry.GetSetting("CFTP", "PROXY", "VALUE", "0") == "1";
            Proxy.Host = CRegistry.GetSetting("CFTP", "PROXY", "HOST", "");
            // A bad proxy port leaves Proxy.Port at the value the CFtpProxy started with.
            if (int.TryParse(CRegistry.GetSetting("CFTP", "PROXY", "PORT", "21"), out port))
            {
                Proxy.Port = port;
            }
        }
    }
}
