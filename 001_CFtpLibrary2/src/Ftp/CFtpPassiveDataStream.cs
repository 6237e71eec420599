/*
 * Opens a passive-mode FTP data channel, where this host connects to the server. The constructor
 * sends PASV, parses the host and port from the parenthesised reply and connects to them straight
 * away, throwing unless the reply is 227. Open sets the timeouts and wraps the socket stream in a
 * reader, which Read, Write and ReadLine then use. Close closes the reader and stream.
 */
using System;
using CFtpLibrary2.Core;
using System.IO;
using System.Net.Sockets;
using System.Text.RegularExpressions;

namespace CFtpLibrary2.Ftp
{
    internal class CFtpPassiveDataStream : CFtpDataStream
    {
        private CFtp m_Ftp;
        private TcpClient m_TcpClient;
        private Stream m_Stream;
        private StreamReader m_StreamReader;
        /// <summary>
        /// Greedy: group 2 captures everything between the first '(' and the last ')' of the reply
        /// line.
        /// </summary>
        private Regex m_regularExpression = new Regex(@"(\()(.*)(\))");

        public override void Open()
        {
                m_TcpClient.NoDelay = false;
                // ConnectionTimeout is in seconds, so 30 becomes 30000 ms.
                m_TcpClient.ReceiveTimeout = m_Ftp.ConnectionSettings.ConnectionTimeout * 1000;
                m_TcpClient.SendTimeout = m_Ftp.ConnectionSettings.ConnectionTimeout * 1000;
                m_Stream = m_TcpClient.GetStream();
                m_StreamReader = new StreamReader(m_Stream);
        }

        public override void Write(ref byte[] Buffer, ref int Offset, ref int Size)
        {
                m_Stream.Write(Buffer, Offset, Size);
        }

        public override int Read(ref byte[] Buffer, ref int Offset, ref int Size)
        {
            return m_Stream.Read(Buffer, Offset, Size);
        }

        public override string ReadLine()
        {
            return m_StreamReader.ReadLine();
        }

        public override void Close()
        {
            m_StreamReader.Close();
            m_Stream.Close();
        }
        /// <summary>
        /// The connection is made here rather than in Open, so constructing the object already
        /// needs the server to accept it.
        /// </summary>
        public CFtpPassiveDataStream(CFtp ftp)
        {
            m_Ftp = ftp;
            int Port = 0;
            string Address = "";
            GetPassivePort(ref Address, ref Port);
            m_TcpClient = new TcpClient();
            m_TcpClient.ReceiveTimeout = ftp.ConnectionSettings.ConnectionTimeout * 1000;
            m_TcpClient.SendTimeout = ftp.ConnectionSettings.ConnectionTimeout * 1000;
            m_TcpClient.Connect(Address, Port);            
        }

        ~CFtpPassiveDataStream()
        {
            m_StreamReader = null;
            m_Stream = null;
            m_TcpClient = null;
        }


        private void GetPassivePort(ref string Ipaddress, ref int Port)
        {
            m_Ftp.SendCommand("PASV", false);
            int Response = m_Ftp.LastResponse.ResponseCode;
            if (Response == (int)CFtpResponse.ResponseCodes.ENTERPASSIVEMODE)
            {
                // Peek returns the first line of the PASV reply without removing it.
                string commaSeperatedValues = m_regularExpression.Match((string)m_Ftp.LastResponse.Responses.Peek()).Groups[2].Value;
                string[] arrayofvalues;
                arrayofvalues = commaSeperatedValues.Split(',');
                // Values five and six are the port's high and low bytes: "15,161" gives 15*256 +
                // 161 = 4001.
                Port = (int.Parse(arrayofvalues[4]) * 256) + int.Parse(arrayofvalues[5]);
                // The first four values are the IPv4 address bytes, rejoined with dots.
                Ipaddress = arrayofvalues[0] + "." + arrayofvalues[1] + "." + arrayofvalues[2] + "." + arrayofvalues[3];
            }
            else
            {
                // Any reply code other than 227 ends here, before a connection is tried.
                throw(new CFtpException("Failed to enter passive mode."));
            }
        }
    }
}
