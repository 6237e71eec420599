/*
 * Reads and writes string values under Software\VB and VBA Program Settings\<Appname>\<Section> in
 * the current user's registry hive, with every access going through one lock. GetSetting opens
 * each level read-only and falls back to the default when any level is missing. SaveSetting opens
 * each level for writing and creates it when absent. Both log exceptions and swallow them.
 */
using System;
using Microsoft.Win32;
using System.Reflection;

namespace CFtpLibrary2.Common
{
    public class CRegistry
{
        // Mono's registry drops a key that another thread closes while it is open: the workers read one at a time.
        private static readonly object m_Lock = new object();

        /// <summary>
        /// Returns Defaultvalue unless all four keys open and hold Key. tmp is set to the default
        /// first, so a non-string value, whose cast throws, is logged and the default is returned.
        /// </summary>
        public static string GetSetting(string Appname, string Section, string Key, string Defaultvalue)
	{
                RegistryKey rk = null;
                RegistryKey sk1 = null;
                RegistryKey sk2 = null;
                RegistryKey sk3 = null;
                string tmp = "";
                // The lock's body is the whole try statement, so opening, reading and closing all
                // happen under it.
                lock (m_Lock)
                try
                {
                    
                    tmp = Defaultvalue;

                    rk = Registry.CurrentUser.OpenSubKey("Software");
                    if (rk != null)
                    {
                        sk1 = rk.OpenSubKey("VB and VBA Program Settings");
                        if (sk1 != null)
                        {

                            sk2 = sk1.OpenSubKey(Appname);
                            if (sk2 != null)
                            {
                                sk3 = sk2.OpenSubKey(Section);

                                if (sk3 != null)
                                {
                                    tmp = (string)sk3.GetValue(Key, Defaultvalue);
                                    sk3.Close();
                                }
                                sk2.Close();
                            }
                            sk1.Close();
                        }
                        rk.Close();
                    }

                }
                catch (Exception Ex)
                {
                    CFtpLog.LogMessage(Ex.Message, MethodBase.GetCurrentMethod().Name);
                }
                return tmp;
	}
        /// <summary>
        /// Missing values come back as an empty string.
        /// </summary>
        public static string GetSetting(string Appname, string Section, string Key)
        {
            return GetSetting(Appname, Section, Key,"");
        }

        /// <summary>
        /// Creates any missing key along the path, then writes Value as a string; failures are only
        /// logged, so callers get no signal that nothing was saved.
        /// </summary>
        public static void SaveSetting(string Appname, string Section, string Key, string Value)
	{
                lock (m_Lock)
                try
                {
                    RegistryKey rk = Registry.CurrentUser.OpenSubKey("Software",true);
                   
                    if (rk == null )
                    {
                        rk = Registry.Users.CreateSubKey("Software");
                    }
                    RegistryKey sk1 = rk.OpenSubKey("VB and VBA Program Settings",true);
                    if (sk1 == null )
                    {
                        sk1 = rk.CreateSubKey("VB and VBA Program Settings");
                    }

                    RegistryKey sk2 = sk1.OpenSubKey(Appname,true);

                    if (sk2 == null )
                    {
                        sk2 = sk1.CreateSubKey(Appname);
                    }

                    RegistryKey sk3 = sk2.OpenSubKey(Section,true);
                    if (sk3 == null)
                    {
                        sk3 = sk2.CreateSubKey(Section);
                    }
                    sk3.SetValue(Key, Value);
                    sk3.Close();
                    sk2.Close();
                    sk1.Close();
                    rk.Close();
                }
                catch (Exception Ex)
                {
                    CFtpLog.LogMessage(Ex.Message, MethodBase.GetCurrentMethod().Name);
                }
	}
    }

}
