/*
 * Runs the FTP client library's jobs against a per-test Site in "pasv", "active" or "sftp" mode:
 * each test seeds server files with Site.Put, drives a CFtpMainThread (listing, folder and file
 * operations) or a connected CFtpTransferThread (downloads, uploads, queueing), then checks the
 * server's disk through Site.Disk and the events it captured. Folder, snapshot and log jobs are
 * checked by the AddFileToQueue events they raise. A few tests swap the server for the one-session
 * FakeFtp below, which points the site at itself by rewriting a saved setting. Test
 * parallelization is turned off for the assembly, so that setting and the static
 * Site.TransferAction are never changed by two tests at once.
 */
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Sockets;
using System.Text;
using System.Threading;
using System.Threading.Tasks;
using CFtpLibrary2.Common;
using CFtpLibrary2.Core;
using CFtpLibrary2.Ftp;
using CFtpLibrary2.FtpClient;
using Microsoft.VisualBasic;
using Xunit;

[assembly: CollectionBehavior(DisableTestParallelization = true)]

namespace CFtpLibrary2.Tests
{
    /// <summary>
    /// MELDEMEX's jobs through CFtpMainThread (the remote list view) and CFtpTransferThread (the
    /// queue), against the local FTP (passive, active) and SFTP servers.
    /// </summary>
    public class JobTests
    {
        /// <summary>
        /// Builds a main thread bound to the site's details that appends every finished listing and
        /// every error message to the caller's lists; it does not connect, so each test chooses the
        /// Connect argument itself.
        /// </summary>
        private static CFtpMainThread Main(Site site, List<CFtpDirectory> listings, List<string> errors)
        {
            CFtpMainThread main = new CFtpMainThread();
            main.FtpDetails = site.Details;
            main.ListingComplete += (s, e) => listings.Add(e.Directory);
            main.ErrorOccured += (s, e) => errors.Add(e.ErrorMessage);
            return main;
        }

        /// <summary>
        /// Unlike Main, this helper connects at once and fails the test if the connection is
        /// refused, so every caller starts with a live session. Folder, snapshot and log jobs
        /// report files through AddFileToQueue rather than transferring them, and the caller's list
        /// collects those reports.
        /// </summary>
        private static CFtpTransferThread Transfer(Site site, List<CFtpAddFileToQueueEventArgs> queued)
        {
            CFtpTransferThread transfer = new CFtpTransferThread();
            transfer.FtpDetails = site.Details;
            transfer.AddFileToQueue += (s, e) => queued.Add(e);
            Assert.True(transfer.Connect());
            return transfer;
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("active")]
        [InlineData("sftp")]
        public void LoginListsStartupFolderThenChangesFolderAndGoesUp(string mode)
        {
            using (Site site = new Site(mode))
            {
                site.Put("a.txt", "abc");
                site.Put("sub/b.txt", "b");
                List<CFtpDirectory> listings = new List<CFtpDirectory>();
                List<string> errors = new List<string>();
                CFtpMainThread main = Main(site, listings, errors);
                List<CFtpStateChangedEventArgs.StateConstants> states = new List<CFtpStateChangedEventArgs.StateConstants>();
                main.StateChanged += (s, e) => states.Add(e.State);

                // With true, the test expects a listing of the startup folder to be raised during
                // Connect, which listings.Last() reads next.
                Assert.True(main.Connect(true));
                Assert.Contains(CFtpStateChangedEventArgs.StateConstants.LOGGEDIN, states);
                CFtpDirectory listed = listings.Last();
                // The listing's Fullpath ends with a slash, while CurrentDirectory below has none.
                Assert.Equal(site.Dir + "/", listed.Fullpath);
                // The size 3 is the length of the "abc" put above.
                Assert.Equal(3, listed.Files.Single(f => f.Name == "a.txt").Size);
                Assert.Equal("sub", listed.SubDirectories.Single().Name);

                main.ChangeDirectory(site.Dir + "/sub", true);
                Assert.Equal(site.Dir + "/sub", main.CurrentDirectory);
                Assert.Equal("b.txt", listings.Last().Files.Single().Name);
                main.GoOneLevelUp();
                Assert.Equal(site.Dir, main.CurrentDirectory);
                Assert.Empty(errors);

                main.Disconnect();
                Assert.False(main.IsConnected);
                // The last state raised after Disconnect must be NOTCONNECTED, not merely present
                // somewhere in the list.
                Assert.Equal(CFtpStateChangedEventArgs.StateConstants.NOTCONNECTED, states.Last());
            }
        }

        [Fact]
        public void RepliesThatArriveTogetherAreReadOneByOne()
        {
            // Both replies sit in one buffer; each CFtpResponse must stop after its own line, or
            // the second would find the stream already drained.
            MemoryStream control = new MemoryStream(Encoding.ASCII.GetBytes("150 Opening data connection\r\n226 Transfer complete\r\n"));
            Assert.Equal(150, new CFtpResponse(control).ResponseCode);
            Assert.Equal(226, new CFtpResponse(control).ResponseCode);
        }

        [Fact]
        public void MultiLineReplyWithPlainTextLinesIsRead()
        {
            // The "230-" opening line marks a multi-line reply that ends at "230 "; the middle
            // line has no code, and all three lines are kept in Responses.
            MemoryStream control = new MemoryStream(Encoding.ASCII.GetBytes("230-Welcome\r\nPlease behave.\r\n230 Logged in\r\n"));
            CFtpResponse reply = new CFtpResponse(control);
            Assert.Equal(230, reply.ResponseCode);
            Assert.Equal(3, reply.Responses.Count);
        }

        [Fact]
        public void ReplyWaitingOnAnIdleConnectionClosesIt()
        {
            using (Site site = new Site("pasv"))
            using (FakeFtp fake = new FakeFtp(site))
            {
                // After the login's PWD the fake waits one second and then sends an unrequested
                // "200 late", leaving an unread reply on the control connection.
                fake.AfterLogin = w => { Thread.Sleep(1000); w.WriteLine("200 late"); };
                CFtpMainThread main = Main(site, new List<CFtpDirectory>(), new List<string>());
                Assert.True(main.Connect(false));
                // 2.5 seconds covers the one-second delay, so the late reply is already waiting
                // when GetConnectionTimeOut runs, and the test expects that call to close the
                // connection.
                Thread.Sleep(2500);
                main.GetConnectionTimeOut(false);
                Assert.False(main.IsConnected);
            }
        }

        [Fact]
        public void ActiveListingAfterDisconnectFailsWithoutEndingTheProcess()
        {
            using (Site site = new Site("active"))
            {
                List<string> errors = new List<string>();
                CFtpMainThread main = Main(site, new List<CFtpDirectory>(), errors);
                Assert.True(main.Connect(true));
                main.Disconnect();
                // Listing after Disconnect in active mode must report "LIST ERROR" through
                // ErrorOccured rather than throw.
                main.RefreshCurrentDirectory();
                Assert.Contains("LIST ERROR", errors);
                // Forces finalizers to run inside the test; an exception thrown by a finalizer
                // ends the .NET process, so a fault there would stop the run here instead of
                // passing silently.
                GC.Collect();
                GC.WaitForPendingFinalizers();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("sftp")]
        public void WrongPasswordIsRefusedWithError(string mode)
        {
            // The second argument gives the site a password the server will not accept.
            using (Site site = new Site(mode, "not-the-password"))
            {
                List<string> errors = new List<string>();
                CFtpMainThread main = Main(site, new List<CFtpDirectory>(), errors);
                Assert.False(main.Connect(true));
                Assert.False(main.IsConnected);
                Assert.NotEmpty(errors);
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("sftp")]
        public void MakesRenamesChmodsAndDeletesFoldersAndFiles(string mode)
        {
            using (Site site = new Site(mode))
            {
                site.Put("f.txt", "f");
                site.Put("tree/a/b/c.txt", "c");
                site.Put("tree/d.txt", "d");
                List<CFtpDirectory> listings = new List<CFtpDirectory>();
                List<string> errors = new List<string>();
                CFtpMainThread main = Main(site, listings, errors);
                Assert.True(main.Connect(true));

                // CreateDirectory and DeleteDirectory take names relative to the current folder,
                // while RenameFile takes full remote paths; the new folder showing in the latest
                // listing shows the view is refreshed after the change.
                main.CreateDirectory("made");
                Assert.True(Directory.Exists(site.Disk(site.Dir + "/made")));
                Assert.Contains(listings.Last().SubDirectories, d => d.Name == "made");
                main.RenameFile(site.Dir + "/made", site.Dir + "/moved");
                Assert.True(Directory.Exists(site.Disk(site.Dir + "/moved")));
                main.DeleteDirectory("moved");
                Assert.False(Directory.Exists(site.Disk(site.Dir + "/moved")));

                main.RenameFile(site.Dir + "/f.txt", site.Dir + "/g.txt");
                Assert.True(File.Exists(site.Disk(site.Dir + "/g.txt")));
                // The mode is passed as an octal string before the path, and Site.Mode reads the
                // same form back from the server's file.
                Assert.True(main.ChangeAttributes("640", site.Dir + "/g.txt"));
                Assert.Equal("640", site.Mode("g.txt"));
                main.DeleteFile("g.txt");
                Assert.False(File.Exists(site.Disk(site.Dir + "/g.txt")));

                // The tree holds files at two depths (tree/d.txt and tree/a/b/c.txt), so the
                // delete must empty nested folders before removing them.
                Assert.True(main.RecursiveDelete(site.Dir + "/tree"));
                Assert.False(Directory.Exists(site.Disk(site.Dir + "/tree")));
                Assert.Empty(errors);
                // After every job has returned, the main thread must no longer report itself busy.
                Assert.False(main.IsBusy);
                main.Disconnect();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("active")]
        [InlineData("sftp")]
        public void DownloadsFileOverwritingRenamingAndResuming(string mode)
        {
            using (Site site = new Site(mode))
            {
                // 20000 ASCII characters cycling a to z, so the file is 20000 bytes and every
                // offset has a checkable character.
                string content = string.Concat(Enumerable.Range(0, 20000).Select(i => (char)('a' + i % 26)));
                site.Put("big.txt", content);
                CFtpTransferThread transfer = Transfer(site, new List<CFtpAddFileToQueueEventArgs>());
                int progress = 0;
                transfer.FileTransferProgressEvent += (s, e) => progress++;
                string local = Path.Combine(site.Local, "big.txt");
                string downloaded = "";

                // With this action the test expects an existing, different local file to be
                // replaced wholly by the server's content.
                Site.TransferAction("2");
                File.WriteAllText(local, "old contents, longer than nothing");
                Assert.True(transfer.DownloadFile(site.Dir + "/big.txt", site.Local, content.Length, ref downloaded));
                Assert.Equal(content, File.ReadAllText(local));
                Assert.True(progress > 0);

                Site.TransferAction("0");
                File.WriteAllText(local, new string('X', 1000));
                Assert.True(transfer.DownloadFile(site.Dir + "/big.txt", site.Local, content.Length, ref downloaded));
                // Worked case: the local file holds 1000 X's, so the download resumes at offset
                // 1000 and appends content.Substring(1000), 19000 characters, giving 20000 in
                // total with the first 1000 left untouched.
                Assert.Equal(new string('X', 1000) + content.Substring(1000), File.ReadAllText(local));

                Site.TransferAction("1");
                Assert.True(transfer.DownloadFile(site.Dir + "/big.txt", site.Local, content.Length, ref downloaded));
                // With this action the file lands under another name, returned through the ref
                // argument, and big.txt is kept, which is why the folder then holds two files.
                Assert.NotEqual(local, Path.GetFullPath(downloaded));
                Assert.Equal(content, File.ReadAllText(downloaded));
                Assert.Equal(2, Directory.GetFiles(site.Local).Length);
                transfer.Disconnect();
            }
        }

        [Fact]
        public void DownloadWhoseDataConnectionStallsFails()
        {
            using (Site site = new Site("active"))
            using (FakeFtp fake = new FakeFtp(site))
            {
                // The data connection sends 100 zero bytes and then stays open for four seconds,
                // while the fake answers SIZE with 1000, so the transfer stalls short of its end.
                fake.Data = d => { d.Send(new byte[100]); Thread.Sleep(4000); };
                CFtpTransferThread transfer = Transfer(site, new List<CFtpAddFileToQueueEventArgs>());
                // The timeout is cut to 1 so the stall outlasts it, and DownloadFile is expected
                // to return false rather than wait for the fake's 226.
                transfer.ConnectionTimeOut = 1;
                string downloaded = "";
                Assert.False(transfer.DownloadFile("/f.bin", site.Local, 0, ref downloaded));
                transfer.Disconnect();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("active")]
        [InlineData("sftp")]
        public void UploadsFileIntoNewRemoteFolders(string mode)
        {
            using (Site site = new Site(mode))
            {
                File.WriteAllText(Path.Combine(site.Local, "up.txt"), "uploaded");
                CFtpTransferThread transfer = Transfer(site, new List<CFtpAddFileToQueueEventArgs>());
                // The local path is joined with a backslash, and the remote folders new/sub do not
                // yet exist, so the upload must create both levels.
                Assert.True(transfer.UploadFile(site.Local + "\\up.txt", site.Dir + "/new/sub"));
                Assert.Equal("uploaded", File.ReadAllText(site.Disk(site.Dir + "/new/sub/up.txt")));
                // No file with the ._tmp suffix may be left beside the uploaded one.
                Assert.False(File.Exists(site.Disk(site.Dir + "/new/sub/up.txt._tmp")));
                transfer.Disconnect();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("sftp")]
        public void QueuesEachFileOfDownloadedAndUploadedFolders(string mode)
        {
            using (Site site = new Site(mode))
            {
                site.Put("fold/a.txt", "a");
                site.Put("fold/sub/b.txt", "bb");
                Directory.CreateDirectory(Path.Combine(site.Local, "up/s"));
                File.WriteAllText(Path.Combine(site.Local, "up/c.txt"), "c");
                File.WriteAllText(Path.Combine(site.Local, "up/s/d.txt"), "d");
                List<CFtpAddFileToQueueEventArgs> queued = new List<CFtpAddFileToQueueEventArgs>();
                CFtpTransferThread transfer = Transfer(site, queued);

                // DownloadFolder transfers nothing itself: it raises one Download queue entry per
                // remote file, including those in subfolders, and creates the matching local
                // folders.
                Assert.True(transfer.DownloadFolder(site.Dir + "/fold", site.Local, "", false));
                Assert.Equal(new[] { "a.txt", "b.txt" }, queued.Select(q => q.Filename).OrderBy(n => n));
                Assert.All(queued, q => Assert.Equal(CFtpAddFileToQueueEventArgs.ActionType.Download, q.Action));
                // For a downloaded file RemotePath is the file's own remote folder with no
                // trailing slash.
                Assert.Equal(site.Dir + "/fold/sub", queued.Single(q => q.Filename == "b.txt").RemotePath);
                Assert.True(Directory.Exists(Path.Combine(site.Local, "fold/sub")));

                queued.Clear();
                // Uploading the local "up" folder places it under site.Dir, creating remote
                // folders up front and queueing each file as an Upload.
                Assert.True(transfer.UploadFolder(site.Local + "\\up", site.Dir));
                Assert.Equal(new[] { "c.txt", "d.txt" }, queued.Select(q => q.Filename).OrderBy(n => n));
                Assert.All(queued, q => Assert.Equal(CFtpAddFileToQueueEventArgs.ActionType.Upload, q.Action));
                // For an upload RemotePath ends with a slash, unlike the download entries above.
                Assert.Equal(site.Dir + "/up/s/", queued.Single(q => q.Filename == "d.txt").RemotePath);
                Assert.True(Directory.Exists(site.Disk(site.Dir + "/up/s")));
                transfer.Disconnect();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("sftp")]
        public void SnapshotThenQueuesOnlyNewFiles(string mode)
        {
            using (Site site = new Site(mode))
            {
                site.Put("snap/old.txt", "old");
                site.Put("snap/in/old2.txt", "old");
                List<CFtpAddFileToQueueEventArgs> queued = new List<CFtpAddFileToQueueEventArgs>();
                CFtpTransferThread transfer = Transfer(site, queued);
                // Taking a snapshot queues nothing; the result is stored under the site's bookmark
                // and read back through CFtpSnapShot.GetSnapShot.
                Assert.True(transfer.SnapshotSite(site.Dir + "/snap"));
                Assert.Empty(queued);
                CFtpDirectory saved = CFtpSnapShot.GetSnapShot(site.Bookmark).Directory;
                // Feeds one Unix-style LIST line to the saved directory; the test expects the
                // parsed result to hold exactly the file old.txt.
                saved.Refresh(new Queue(new[] { "-rw-r--r-- 1 ftp ftp 3 Sep 24 15:50 old.txt" }));
                Assert.Equal("old.txt", saved.Files.Single().Name);

                site.Put("snap/in/new.txt", "new");
                // A file added in a subfolder after the snapshot is the only one queued; the two
                // files already recorded are skipped.
                Assert.True(transfer.DownloadUsingSnapShot(site.Dir + "/snap", site.Local, 0, ""));
                Assert.Equal("new.txt", queued.Single().Filename);
                Assert.Equal(CFtpAddFileToQueueEventArgs.ActionType.Download, queued.Single().Action);
                transfer.Disconnect();
            }
        }

        [Fact]
        public void SnapshotOfAFolderThatIsNotThereFails()
        {
            using (Site site = new Site("pasv"))
            {
                CFtpTransferThread transfer = Transfer(site, new List<CFtpAddFileToQueueEventArgs>());
                // Runs on a task with a 120-second limit, so a hang on the missing folder fails
                // the test instead of blocking the whole run.
                Task<bool> snapshot = Task.Run(() => transfer.SnapshotSite(site.Dir + "/gone"));
                Assert.True(snapshot.Wait(TimeSpan.FromSeconds(120)));
                Assert.False(snapshot.Result);
                transfer.Disconnect();
            }
        }

        [Theory]
        [InlineData("pasv")]
        [InlineData("sftp")]
        public void DownloadByLogQueuesLogFilesNotYetHere(string mode)
        {
            using (Site site = new Site(mode))
            {
                site.Put("log/xEC_1.xml", "<a/>");
                site.Put("log/yEC_2.xml", "<b/>");
                site.Put("log/other.txt", "o");
                // yEC_2.xml already exists locally, so of the three remote files only xEC_1.xml is
                // expected to be queued, and as DownloadandDelete.
                File.WriteAllText(Path.Combine(site.Local, "yEC_2.xml"), "<b/>");
                List<CFtpAddFileToQueueEventArgs> queued = new List<CFtpAddFileToQueueEventArgs>();
                CFtpTransferThread transfer = Transfer(site, queued);
                Assert.True(transfer.DownloadUsingLog(site.Local, site.Dir + "/log"));
                Assert.Equal("xEC_1.xml", queued.Single().Filename);
                Assert.Equal(CFtpAddFileToQueueEventArgs.ActionType.DownloadandDelete, queued.Single().Action);
                transfer.Disconnect();
            }
        }

        /// <summary>
        /// A one-session FTP server on 127.0.0.1 that the site points to, for what the local
        /// servers never do: it answers the login, runs AfterLogin after the login's PWD, and
        /// hands RETR's active data connection to Data before it replies 226.
        /// </summary>
        private sealed class FakeFtp : IDisposable
        {
            /// <summary>
            /// Port 0 lets the system pick a free loopback port, read back from LocalEndpoint in
            /// the constructor.
            /// </summary>
            private readonly TcpListener m_Listener = new TcpListener(IPAddress.Loopback, 0);
            private int m_DataPort;
            /// <summary>
            /// Both hooks default to doing nothing; tests set them before connecting, since the
            /// serving thread calls them mid-session.
            /// </summary>
            public Action<StreamWriter> AfterLogin = w => { };
            public Action<Socket> Data = d => { };

            public FakeFtp(Site site)
            {
                m_Listener.Start();
                // Writes the listener's port as the bookmark's PORT setting, which sends the
                // site's next connection to this fake.
                Interaction.SaveSetting("CFTP", site.Bookmark, "PORT", ((IPEndPoint)m_Listener.LocalEndpoint).Port.ToString());
                // A background thread does not keep the test process alive if the session never
                // ends.
                new Thread(Serve) { IsBackground = true }.Start();
            }

            private void Serve()
            {
                // Accepts exactly one client; a second connection to the site would get no answer.
                using (TcpClient client = m_Listener.AcceptTcpClient())
                {
                    StreamReader r = new StreamReader(client.GetStream());
                    // AutoFlush sends each reply at once, and NewLine makes every reply end in
                    // CRLF as FTP replies do.
                    StreamWriter w = new StreamWriter(client.GetStream()) { AutoFlush = true, NewLine = "\r\n" };
                    w.WriteLine("220 fake");
                    bool loggedIn = false;
                    // The loop ends when the client closes the control connection and ReadLine
                    // returns null.
                    for (string line = r.ReadLine(); line != null; line = r.ReadLine())
                    {
                        // Only the first word selects the reply; any command not listed gets "200
                        // ok".
                        switch (line.Split(' ')[0])
                        {
                            case "USER": w.WriteLine("331 password"); break;
                            case "PASS": w.WriteLine("230 logged in"); break;
                            case "REST": w.WriteLine("350 restarting"); break;
                            case "SYST": w.WriteLine("215 UNIX Type: L8"); break;
                            case "CWD": w.WriteLine("250 changed"); break;
                            case "SIZE": w.WriteLine("213 1000"); break;
                            case "PWD":
                                w.WriteLine("257 \"/\"");
                                // The flag limits AfterLogin to the first PWD, which the login
                                // sequence sends.
                                if (!loggedIn)
                                {
                                    loggedIn = true;
                                    AfterLogin(w);
                                }
                                break;
                            case "PORT":
                                // "PORT h1,h2,h3,h4,p1,p2" gives the port as p1*256+p2; for "PORT
                                // 127,0,0,1,4,1" that is 4*256+1 = 1025. Substring(5) drops "PORT
                                // ".
                                string[] hostPort = line.Substring(5).Split(',');
                                m_DataPort = int.Parse(hostPort[4]) * 256 + int.Parse(hostPort[5]);
                                w.WriteLine("200 port");
                                break;
                            case "RETR":
                                w.WriteLine("150 opening");
                                // Connects to loopback whatever host the PORT command named, and
                                // sends 226 only after Data returns and the data socket is
                                // disposed.
                                using (TcpClient data = new TcpClient("127.0.0.1", m_DataPort))
                                {
                                    Data(data.Client);
                                }
                                w.WriteLine("226 done");
                                break;
                            default: w.WriteLine("200 ok"); break;
                        }
                    }
                }
            }

            /// <summary>
            /// Stopping the listener ends new accepts; a session already accepted runs on in its
            /// background thread.
            /// </summary>
            public void Dispose()
            {
                m_Listener.Stop();
            }
        }
    }
}
