/*
 * Encrypts with AES using keys that PBKDF2 (Rfc2898DeriveBytes) derives from a password and a
 * salt. Strings and the stream wrappers use a key derived from fixed inputs inside the class, so
 * anything Encrypt produces can be read back by Decrypt in any process. Files use the user's
 * password with a random salt for each file. EncryptFile writes a header of magic bytes, the salt
 * and extra derived check bytes before the ciphertext. DecryptFile rebuilds the key from that salt
 * and compares the check bytes, so it rejects a wrong password before it writes any output.
 * Decrypt and the file methods log failures and report them as "" or false instead of throwing.
 */
using System;
using System.IO;
using System.Reflection;
using System.Security.Cryptography;
using System.Text;

namespace CFtpLibrary2.Common
{
    /// <summary>
    /// AES encryption for MELDEMEX: stored passwords and the bookmark export use the library's own
    /// key; files use the password the user gives.
    /// </summary>
    public static class CCryptography
    {
        private const int SaltSize = 16;
        private const int CheckSize = 16;
        /// <summary>
        /// PBKDF2 iteration count. Changing it changes every derived key, so stored passwords and
        /// files encrypted earlier would no longer decrypt.
        /// </summary>
        private const int Iterations = 10000;
        /// <summary>
        /// The 8 ASCII bytes that open a file made by EncryptFile. They start the 40-byte header (8
        /// magic, 16 salt, 16 check), which DecryptFile compares byte by byte.
        /// </summary>
        private static readonly byte[] m_FileMagic = Encoding.ASCII.GetBytes("CFTPENC1");

        /// <summary>
        /// Takes 64 bytes from one PBKDF2 stream in a fixed order: 32 for an AES-256 key, 16 for
        /// the IV and 16 for the check value. Reordering these calls changes all three and breaks
        /// every string and file already encrypted. The caller owns the returned Aes.
        /// </summary>
        private static Aes CreateAes(string password, byte[] salt, out byte[] check)
        {
            using (Rfc2898DeriveBytes derive = new Rfc2898DeriveBytes(password, salt, Iterations))
            {
                Aes aes = Aes.Create();
                aes.Key = derive.GetBytes(32);
                aes.IV = derive.GetBytes(16);
                check = derive.GetBytes(CheckSize);
                return aes;
            }
        }

        /// <summary>
        /// Derives the same key and IV on every call from constants. This is what lets Decrypt and
        /// GetDecryptedInStream read data written earlier by Encrypt and GetEncryptedOutStream. The
        /// check bytes are discarded.
        /// </summary>
        private static Aes CreateLibraryAes()
        {
            byte[] check;
            return CreateAes("CFtpLibrary2", Encoding.ASCII.GetBytes("CFtpLibrary2.Common"), out check);
        }

        /// <summary>
        /// Encrypts Plain to Base64 text in Cipher.
        /// </summary>
        public static void Encrypt(string Plain, ref string Cipher)
        {
            using (Aes aes = CreateLibraryAes())
            using (ICryptoTransform t = aes.CreateEncryptor())
            {
                // A null Plain is encrypted as the empty string. The default padding fills whole
                // 16-byte blocks, so even "" gives 16 bytes, which is 24 Base64 characters.
                byte[] data = Encoding.UTF8.GetBytes(Plain ?? "");
                Cipher = Convert.ToBase64String(t.TransformFinalBlock(data, 0, data.Length));
            }
        }

        /// <summary>
        /// Decrypts text made by Encrypt into Plain; "" gives "", text that does not decrypt gives "".
        /// </summary>
        public static void Decrypt(string Cipher, ref string Plain)
        {
            // Null or empty input returns at once without building a cipher, so an unset stored
            // value reads back as "".
            if (string.IsNullOrEmpty(Cipher))
            {
                Plain = "";
                return;
            }
            // Bad Base64, or data not encrypted with the library key (a padding error after
            // decryption), ends in the catch. Plain and Cipher may be the same variable, as
            // CFtpDetails passes them, because Plain is assigned only after decryption.
            try
            {
                using (Aes aes = CreateLibraryAes())
                using (ICryptoTransform t = aes.CreateDecryptor())
                {
                    byte[] data = Convert.FromBase64String(Cipher);
                    Plain = Encoding.UTF8.GetString(t.TransformFinalBlock(data, 0, data.Length));
                }
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, MethodBase.GetCurrentMethod().Name);
                Plain = "";
            }
        }

        /// <summary>
        /// Wraps Stream so that writes are encrypted with the library key. The caller must dispose
        /// the CryptoStream or call FlushFinalBlock so the last padded block reaches Stream.
        /// </summary>
        public static CryptoStream GetEncryptedOutStream(Stream Stream)
        {
            Aes aes = CreateLibraryAes();
            return new CryptoStream(Stream, aes.CreateEncryptor(), CryptoStreamMode.Write);
        }

        /// <summary>
        /// Reads back what GetEncryptedOutStream wrote. Data encrypted with any other key fails at
        /// the final padding check.
        /// </summary>
        public static CryptoStream GetDecryptedInStream(Stream Stream)
        {
            Aes aes = CreateLibraryAes();
            return new CryptoStream(Stream, aes.CreateDecryptor(), CryptoStreamMode.Read);
        }

        /// <summary>
        /// Encrypts SourceFile with Password into DestinationFile. An existing destination is
        /// replaced only when Overwrite is true.
        /// </summary>
        public static bool EncryptFile(string SourceFile, string Password, string DestinationFile, bool Overwrite)
        {
            try
            {
                // Checked before any file is opened, so a refused overwrite leaves both files
                // untouched.
                if (File.Exists(DestinationFile) && !Overwrite)
                {
                    return false;
                }
                // A fresh random salt on each call means the same file and password encrypt to
                // different bytes. The salt must therefore be stored in the header for decryption.
                byte[] salt = new byte[SaltSize];
                using (RandomNumberGenerator rng = RandomNumberGenerator.Create())
                {
                    rng.GetBytes(salt);
                }
                byte[] check;
                // The source is opened before the destination is created, so a missing source
                // fails without creating or truncating DestinationFile.
                using (Aes aes = CreateAes(Password, salt, out check))
                using (FileStream input = new FileStream(SourceFile, FileMode.Open, FileAccess.Read))
                using (FileStream output = new FileStream(DestinationFile, FileMode.Create, FileAccess.Write))
                {
                    // The header order must match DecryptFile's reads: magic, salt, check, then
                    // ciphertext.
                    output.Write(m_FileMagic, 0, m_FileMagic.Length);
                    output.Write(salt, 0, salt.Length);
                    output.Write(check, 0, check.Length);
                    // Disposing the CryptoStream writes the final padded block before output is
                    // closed.
                    using (CryptoStream cs = new CryptoStream(output, aes.CreateEncryptor(), CryptoStreamMode.Write))
                    {
                        input.CopyTo(cs);
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, MethodBase.GetCurrentMethod().Name);
                return false;
            }
        }

        /// <summary>
        /// Decrypts a file made by EncryptFile; false on a wrong password or a file it did not make.
        /// The encrypted file is kept.
        /// </summary>
        public static bool DecryptFile(string SourceFile, string Password, string DestinationFile, bool Overwrite)
        {
            try
            {
                if (File.Exists(DestinationFile) && !Overwrite)
                {
                    return false;
                }
                using (FileStream input = new FileStream(SourceFile, FileMode.Open, FileAccess.Read))
                {
                    byte[] header = new byte[m_FileMagic.Length + SaltSize + CheckSize];
                    // A file shorter than the 40-byte header cannot be one that EncryptFile made.
                    if (input.Read(header, 0, header.Length) != header.Length)
                    {
                        return false;
                    }
                    for (int i = 0; i < m_FileMagic.Length; i++)
                    {
                        if (header[i] != m_FileMagic[i])
                        {
                            return false;
                        }
                    }
                    // The salt sits right after the magic bytes. Deriving with it and Password
                    // regenerates the key, IV and check bytes that EncryptFile used.
                    byte[] salt = new byte[SaltSize];
                    Array.Copy(header, m_FileMagic.Length, salt, 0, SaltSize);
                    byte[] check;
                    using (Aes aes = CreateAes(Password, salt, out check))
                    {
                        // A mismatch means a wrong password or a damaged header. The method
                        // returns false before DestinationFile is opened, so no output is written.
                        for (int i = 0; i < CheckSize; i++)
                        {
                            if (header[m_FileMagic.Length + SaltSize + i] != check[i])
                            {
                                return false;
                            }
                        }
                        // The CryptoStream reads on from just past the 40-byte header, because
                        // input's position is already there.
                        using (CryptoStream cs = new CryptoStream(input, aes.CreateDecryptor(), CryptoStreamMode.Read))
                        using (FileStream output = new FileStream(DestinationFile, FileMode.Create, FileAccess.Write))
                        {
                            cs.CopyTo(output);
                        }
                    }
                }
                return true;
            }
            catch (Exception ex)
            {
                CFtpLog.LogMessage(ex.Message, MethodBase.GetCurrentMethod().Name);
                return false;
            }
        }
    }
}
