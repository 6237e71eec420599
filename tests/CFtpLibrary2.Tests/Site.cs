/*
 * Creates a throwaway FTP or SFTP bookmark for tests and removes it again. The constructor makes
 * the remote folder (through its place on local disk) and a local temp folder, saves the
 * bookmark's host, port, user, encrypted password, start folder and server type under the CFTP
 * settings, and sets the global PASV value for the mode after remembering its old value and that
 * of TRANSFERACTION. Tests then use Details, Put and Mode. Dispose deletes the bookmark, puts both
 * global values back, and removes the snapshot files and both folders.
 */
using System;
using System.Diagnostics;
using System.IO;
using CFtpLibrary2.Common;
using Microsoft.VisualBasic;

namespace CFtpLibrary2.Tests
{
    /// <summary>
    /// A bookmark written as the Site Manager writes it, pointing at a fresh folder on the local
    /// test server: "pasv"/"active" FTP on 127.0.0.1:2121, "sftp" on 127.0.0.1:2222.
    /// </summary>
    public sealed class Site : IDisposable
    {
        /// <summary>
        /// Eight hex characters of a new GUID; the same name serves as bookmark key and as the
        /// folder name both remotely and locally.
        /// </summary>
        public readonly string Bookmark = "xtest-" + Guid.NewGuid().ToString("N").Substring(0, 8);
        public readonly string Dir;
        public readonly string Local;
        private readonly bool m_Sftp;
        private readonly string m_OldPasv, m_OldAction;

        public Site(string mode, string password = "meldepass")
        {
            m_Sftp = mode == "sftp";
            Dir = (m_Sftp ? "/home/meldetest/" : "/") + Bookmark;
            Local = Path.Combine(Path.GetTempPath(), Bookmark);
            // Disk maps the remote folder to its real location so it can be created straight on
            // the file system.
            Directory.CreateDirectory(Disk(Dir));
            Directory.CreateDirectory(Local);
            Own();
            string encrypted = "";
            CCryptography.Encrypt(password, ref encrypted);
            Interaction.SaveSetting("CFTP", Bookmark, "HOST", "127.0.0.1");
            Interaction.SaveSetting("CFTP", Bookmark, "PORT", m_Sftp ? "2222" : "2121");
            Interaction.SaveSetting("CFTP", Bookmark, "USERNAME", "meldetest");
            Interaction.SaveSetting("CFTP", Bookmark, "PASSWORD", encrypted);
            Interaction.SaveSetting("CFTP", Bookmark, "STARTUP", Dir);
            Interaction.SaveSetting("CFTP", Bookmark, "SERVERTYPE", m_Sftp ? "1" : "0");
            // Both old values are read before PASV is overwritten so Dispose can restore them.
            m_OldPasv = Interaction.GetSetting("CFTP", "PASV", "VALUE", "0");
            m_OldAction = Interaction.GetSetting("CFTP", "TRANSFERACTION", "VALUE", "0");
            Interaction.SaveSetting("CFTP", "PASV", "VALUE", mode == "pasv" ? "1" : "0");
        }

        public CFtpDetails Details
        {
            // Each read builds a new CFtpDetails from the saved bookmark.
            get { return new CFtpDetails(Bookmark); }
        }

        /// <summary>Where a remote path lies on this machine's disk.</summary>
        public string Disk(string remote)
        {
            // For FTP, Disk("/xtest-ab12cd34") gives "/tmp/meldemex-ftp/xtest-ab12cd34"; SFTP
            // paths are already real paths.
            return m_Sftp ? remote : "/tmp/meldemex-ftp" + remote;
        }

        public string Put(string relative, string content)
        {
            string path = Disk(Dir + "/" + relative);
            Directory.CreateDirectory(Path.GetDirectoryName(path));
            File.WriteAllText(path, content);
            // Files written by the test process are handed back to the SFTP account.
            Own();
            return path;
        }

        public string Mode(string relative)
        {
            // stat -c %a prints the octal permission bits, such as "644".
            Process p = Process.Start(new ProcessStartInfo("stat", "-c %a " + Disk(Dir + "/" + relative)) { RedirectStandardOutput = true, UseShellExecute = false });
            // Output is read to the end before waiting so the child cannot stall on a full pipe.
            string result = p.StandardOutput.ReadToEnd().Trim();
            p.WaitForExit();
            return result;
        }

        public static void TransferAction(string value)
        {
            // This value is global; Dispose restores the value seen at construction.
            Interaction.SaveSetting("CFTP", "TRANSFERACTION", "VALUE", value);
        }

        private void Own()
        {
            if (m_Sftp)
            {
                Process.Start("chown", "-R meldetest:meldetest " + Disk(Dir)).WaitForExit();
            }
        }

        public void Dispose()
        {
            Interaction.DeleteSetting("CFTP", Bookmark);
            Interaction.SaveSetting("CFTP", "PASV", "VALUE", m_OldPasv);
            Interaction.SaveSetting("CFTP", "TRANSFERACTION", "VALUE", m_OldAction);
            string sns = CFtpSnapShot.GetSnapshotFilePath(Bookmark);
            // The snapshot file and its .tmp, .cur and .mov companions are removed; File.Delete
            // ignores missing files.
            foreach (string f in new[] { sns, sns + ".tmp", sns + ".cur", sns + ".mov" })
            {
                File.Delete(f);
            }
            foreach (string d in new[] { Disk(Dir), Local })
            {
                // Directory.Delete throws on a missing folder, hence the check.
                if (Directory.Exists(d))
                {
                    Directory.Delete(d, true);
                }
            }
        }
    }
}
