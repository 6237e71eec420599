/*
 * Opens an active-mode FTP data channel, where the server connects back to this host. The
 * constructor picks a free local port by starting a listener on it, then sends PORT with the local
 * address and port as comma-separated bytes and throws unless the reply is 200. Open then blocks
 * until the server connects and wraps the accepted stream in a reader. Read, Write and ReadLine
 * work on that stream, so they need Open first. Close tears down reader, stream, client and
 * listener, ignoring any error.
 */
using CFtpLibrary2.Common;
using CFtpLibrary2.Core;
using System;
using System.IO;
using System.Net;
using System.Net.Sockets;
using System.Threading;

namespace CFtpLibrary2.Ftp
{
    internal class CFtpActiveDataStream : CFtpDataStream
    {
        /// <summary>
        /// Started by GetPort in the constructor; it must be listening before PORT is sent so the
        /// server has something to connect to.
        /// </summary>
        private TcpListener m_TcpListener;
        private TcpClient m_TcpClient;
        private CFtp m_Ftp;
        private Stream m_Stream;
        private StreamReader m_StreamReader;

        public CFtpActiveDataStream(CFtp ftp, string LocalIp)
        {

            this.m_Ftp = ftp;
            IPAddress localAddress;

            localAddress = IPAddress.Parse(LocalIp);

            // GetPort leaves m_TcpListener started on the returned port. The PORT argument splits
            // the port into high and low bytes: 4001 gives 4001/256 = 15 and 4001%256 = 161, sent
            // as ",15,161" after the dotted address rewritten with commas.
            int port = this.GetPort(localAddress);
            string portArgument = string.Concat(new string[5]
			{
				localAddress.ToString().Replace(".", ","),
				",",
				Convert.ToString(port/256),
				",",
				Convert.ToString(port%256)}
			);
            this.m_Ftp.SendCommand("PORT " + portArgument, false);
            // Stopping the listener before throwing frees the port that was just opened.
            if (this.m_Ftp.LastResponse.ResponseCode != (int)CFtpResponse.ResponseCodes.COMMANDSUCCESS)
            {
               this.m_TcpListener.Stop();
               throw new CFtpException("Could not build data connection");
            }
        }

        /// <summary>
        /// Stops a listener that is still running when the object is collected.
        /// </summary>
        ~CFtpActiveDataStream()
        {
            if (this.m_TcpListener != null)
            {
                this.m_TcpListener.Stop();
            }
            this.m_StreamReader = null;
            this.m_Stream = null;
            this.m_TcpListener = null;
        }

        /// <summary>
        /// Reads the last used port from the registry setting, steps it by one and stores it back,
        /// then tries to listen there; a bind failure moves on to the next port. A stored 4000
        /// gives 4001, while a stored 40000 would give 40001, past the limit, so it wraps to 4000.
        /// </summary>
        private int GetPort(IPAddress Ip)
        {
            int port;
            while (true)
            {
                // GetType() returns the same Type object for every instance of this class, so the
                // read, step and save of the shared port counter run one at a time across
                // instances.
                lock (base.GetType())
                {
                    port = Convert.ToInt32(CRegistry.GetSetting("CFTP", "ACTIVEPORT", "VALUE", "4000"));
                    if (port + 1 <= 40000)
                    {
                        port++;
                    }
                    else
                    {
                        port = 4000;
                    }
                    CRegistry.SaveSetting("CFTP", "ACTIVEPORT", "VALUE", port.ToString());
                }
                try
                {
                    this.m_TcpListener = new TcpListener(Ip, port);
                    this.m_TcpListener.Start();
                    break;
                }
                catch (SocketException e)
                {
                    // No port binds to an address that is not of this host
                    if (e.SocketErrorCode == SocketError.AddressNotAvailable)
                    {
                        throw;
                    }
                    continue;
                }
            }
            return port;
        }

        public override void Open()
        {
            // Blocks until the server opens its connection to the listening port.
            this.m_TcpClient = this.m_TcpListener.AcceptTcpClient();
            this.m_TcpClient.NoDelay = false;
            this.m_TcpClient.ReceiveTimeout = 30000;
            this.m_TcpClient.SendTimeout = 30000;
            // The setting is in seconds and replaces the 30-second defaults just set: 60 becomes
            // 60000 ms.
            this.m_TcpClient.ReceiveTimeout = m_Ftp.ConnectionSettings.ConnectionTimeout * 1000;
            this.m_TcpClient.SendTimeout = m_Ftp.ConnectionSettings.ConnectionTimeout * 1000;
            this.m_Stream = this.m_TcpClient.GetStream();
            // The reader buffers ahead of the stream, so a caller should use ReadLine or Read on
            // one channel, not both.
            this.m_StreamReader = new StreamReader(this.m_Stream);
            if (this.m_Stream == null)
            {

                CFtpLog.LogMessage("error in the getstream of function m_TcpClient.GetStream()", "Open CFTPDataStream");
            }
        }

        public override void Write(ref byte[] Buffer, ref int Offset, ref int Size)
        {
            this.m_Stream.Write(Buffer, Offset, Size);
        }

        public override int Read(ref byte[] Buffer, ref int Offset, ref int Size)
        {
            // Returns the number of bytes read, 0 once the server has closed the channel; the ref
            // arguments are not changed.
            return this.m_Stream.Read(Buffer, Offset, Size);
        }

        public override string ReadLine()
        {
            return this.m_StreamReader.ReadLine();
        }

        public override void Close()
        {
            // Steps run in order and any exception is swallowed, which also skips the steps after
            // the one that threw.
            try
            {
                this.m_StreamReader.Close();
                this.m_Stream.Close();
                this.m_TcpClient.Close();
                this.m_TcpListener.Stop();
            }
            catch (Exception)
            {

            }
        }
    }
}
