/*
 * Defines the data-channel contract both modes follow: Open, then Read/Write or ReadLine, then
 * Close.
 */
using CFtpLibrary2.Core;

namespace CFtpLibrary2.Ftp
{
    public abstract class CFtpDataStream
    {
        public abstract void Open();
        public abstract void Write(ref byte[] Buffer, ref int Offset, ref int Size);
        public abstract int Read(ref byte[] Buffer, ref int Offset, ref int Size);
        public abstract string ReadLine();
        public abstract void Close();
    }
}
