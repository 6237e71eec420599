/*
 * Reads one complete FTP control reply from a stream into a queue of lines, with ResponseCode set
 * to the reply's numeric code. A static weak table keeps one reader per stream, so text the reader
 * has buffered past this reply is still there for the next one. Lines whose fourth character is
 * '-' or that start with a space are continuation lines. The reply ends at a line carrying the
 * same code as the first coded line. Any read or parse failure is logged and rethrown as
 * CFtpException.
 */
using System;
using System.Collections;
using System.Globalization;
using System.IO;
using System.Runtime.CompilerServices;
using System.Text;
using CFtpLibrary2.Core;
using CFtpLibrary2.Common;
namespace CFtpLibrary2.Ftp
{
    public class CFtpResponse
    {
        public enum ResponseCodes
        {
            INVALIDCODE = -1,
            DATACHANNELOPENEDTRANSFERSTART = 125,
            FILEOKBEGINOPENDATACHANNEL = 150,
            COMMANDSUCCESS = 200,
            SYSTSUCCESS = 215,
            SERVICEREADY = 220,
            CLOSINGDATACHANNEL = 226,
            ENTERPASSIVEMODE = 227,
            REQUESTFILEACTIONCOMPLETE = 250,
            PWDSUCCESS = 257,
            USERLOGGEDIN = 230,
            USERNOTLOGGEDIN = 530,
            COMMANDNOTUNDERSTOOD = 500,
            USERACCEPTEDWAITINGPASS = 331,
            REQUESTFILEACTIONPENDING = 350,
            SERVICEUNAVAILABLE = 421,
            TRANSFERABORTED = 426
        }
        
        private Queue m_Responses;
        private int m_Responsecode;
        /// <summary>
        /// Entries live only as long as their stream is reachable, so a closed and dropped
        /// connection takes its reader with it.
        /// </summary>
        private static ConditionalWeakTable<Stream, TextReader> m_Readers = new ConditionalWeakTable<Stream, TextReader>();

        public int ResponseCode
        {
            get
            {
                return m_Responsecode;
            }
        }

        public Queue Responses
        {
            get
            {
                return m_Responses;
            }
        }

        public CFtpResponse(Stream m)
        {
            string line;
            // One reader per connection, so a reply that came with this one stays for the next
            TextReader reader = m_Readers.GetValue(m, s => new StreamReader(s));
            m_Responses = new Queue();
            // Stays -1 while lines carry no code, since INVALIDCODE is also -1, so the first line
            // with a valid code sets it.
            int first = -1;
            while(true)
            {
                try
                {
                    line = GetLine(reader);
                    // Inner lines of a multi-line reply may start with any text
                    if(line.Length < 3 || !int.TryParse(line.Substring(0,3), NumberStyles.None, CultureInfo.InvariantCulture, out m_Responsecode))
                    {
                        m_Responsecode = (int)ResponseCodes.INVALIDCODE;
                    }
                    if(first == -1)
                    {
                        first = m_Responsecode;
                    }
                }
                catch(Exception ex)
                {
					CFtpLog.LogMessage(ex.Message,"CFtpResponse Unable to read transport connection");
                    throw  new CFtpException("Operation timed out or aborted");
                }
                m_Responses.Enqueue(line);
                // Lines shorter than four characters cannot be continuations and go straight to
                // the end check.
                if(line.Length >= 4)
                {
                    if(line.Substring(3,1) == "-")
                    {
                        continue;
                    }
                    if(line.StartsWith(" "))
                    {
                        continue;
                    }
                }
                // The reply ends at its code's last line; a reply sent after it is left for the next
                if(m_Responsecode != (int)ResponseCodes.INVALIDCODE && m_Responsecode == first)
                {
                    break;
                }
            }
        }
        /// <summary>
        /// Appends characters until a '\n' arrives, then strips every CR and LF, so "220 Ready\r\n"
        /// returns "220 Ready".
        /// </summary>
        private string GetLine(TextReader reader)
        {
            StringBuilder stb = new StringBuilder();
            while(true)
            {
                char c = ReadAppendChar(reader,stb);
                if(c == '\n')
                {
                    break;
                }
            }
            stb.Replace("\r","");
            stb.Replace("\n","");
            return stb.ToString();
        }
        private char ReadAppendChar(TextReader r,StringBuilder toAppend)
        {
            // Read returns -1 at end of stream; Convert.ToChar throws an OverflowException on it,
            // which the constructor's catch turns into CFtpException.
            int i = r.Read();
            Char c = Convert.ToChar(i);
            toAppend.Append(c);
            return c;
        }
    }
}
