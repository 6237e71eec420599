/*
 * Exposes a TcpClient's underlying Socket through the GetSocket property.
 */
using System.Net.Sockets;

namespace CFtpLibrary2.Ftp
{
    public class CFtpTcpClient : TcpClient
    {
        public Socket GetSocket
        {
            get
            {
                return base.Client;
            }
        }
    }
}
