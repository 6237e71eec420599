using System;
using System.Globalization;
using System.IO;
using System.Reflection;
using System.Text.RegularExpressions;

namespace CFtpLibrary2.Common
{
    /// <summary>
    /// Error log (CFtpLibrary2.log) and snapshot/trace log (CFtpLibrary2Snap.log), kept beside
    /// the library like the .sns files. Logging never throws.
    /// </summary>
    public class CFtpLog
    {
        private static readonly object m_Lock = new object();

        public static void LogMessage(string message, string source)
        {
            WriteLog("CFtpLibrary2.log", message, source);
        }

        public static void LogMessageSnap(string message, string source)
        {
            WriteLog("CFtpLibrary2Snap.log", message, source);
        }

        private static void WriteLog(string fileName, string message, string source)
        {
            try
            {
                string path = Path.Combine(Path.GetDirectoryName(Assembly.GetExecutingAssembly().Location), fileName);
                lock (m_Lock)
                {
                    File.AppendAllText(path, DateTime.Now.ToString("yyyy-MM-dd HH:mm:ss") + "\t" + source + "\t" + message + Environment.NewLine);
                }
            }
            catch
            {
            }
        }

        /// <summary>
        /// Returns a path in the same folder that does not exist yet: name(1).ext, name(2).ext, ...
        /// </summary>
        public static string GetUniqueFilename(string fullPath)
        {
            if (!File.Exists(fullPath))
            {
                return fullPath;
            }
            string dir = Path.GetDirectoryName(fullPath);
            string name = Path.GetFileNameWithoutExtension(fullPath);
            string ext = Path.GetExtension(fullPath);
            int i = 1;
            string result;
            do
            {
                result = Path.Combine(dir, name + "(" + i + ")" + ext);
                i++;
            } while (File.Exists(result));
            return result;
        }

        /// <summary>
        /// Converts a raw LIST timestamp ("Dec 15 19:11", "Dec 15  2025" or "12-15-25  07:11PM")
        /// to a date. A timestamp without a year is in the last twelve months.
        /// </summary>
        public static DateTime ParseTimeStamp(string listTimestamp)
        {
            string text = Regex.Replace((listTimestamp ?? "").Trim(), @"\s+", " ");
            DateTime result;
            if (DateTime.TryParseExact(text, new string[] { "MMM d HH:mm", "MMM d H:mm" }, CultureInfo.InvariantCulture, DateTimeStyles.None, out result))
            {
                if (result > DateTime.Now.AddDays(1))
                {
                    result = result.AddYears(-1);
                }
                return result;
            }
            string[] formats = { "MMM d yyyy", "MM-dd-yy hh:mmtt", "MM-dd-yyyy hh:mmtt", "yyyy MMM dd HH:mm" };
            if (DateTime.TryParseExact(text, formats, CultureInfo.InvariantCulture, DateTimeStyles.None, out result))
            {
                return result;
            }
            return DateTime.Parse(text, CultureInfo.InvariantCulture);
        }
    }
}
