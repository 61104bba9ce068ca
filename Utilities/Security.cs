using System;
using System.Security.Cryptography;
using System.Text;
using System.IO;
using System.Security.Cryptography.X509Certificates;

namespace Utilities
{
    public static class Security
    {
        //---------------------------------------
        // Common security functions.
        //---------------------------------------
        //
        // Encrypt a string using a symmetric cipher.
        //
        // Returns Base 64 encrypted string; includes the initialization vector (IV), 
        // and the Key.
        //
        public static string AE(string U)
        {
            byte[] UnencryptedData = Encoding.Unicode.GetBytes(U);
            RijndaelManaged RM = new RijndaelManaged() { Padding = PaddingMode.ISO10126 };
            string Key = System.Convert.ToBase64String(RM.Key);
            string IV = System.Convert.ToBase64String(RM.IV);
            //
            ICryptoTransform Encryptor = RM.CreateEncryptor();
            MemoryStream MemStream = new MemoryStream();
            CryptoStream CryptoStream = new CryptoStream(MemStream, Encryptor, CryptoStreamMode.Write);
            CryptoStream.Write(UnencryptedData, 0, UnencryptedData.Length);
            CryptoStream.FlushFinalBlock();
            byte[] EncryptedData = MemStream.ToArray();
            MemStream.Close();
            CryptoStream.Close();
            string FinalString = System.Convert.ToBase64String(EncryptedData);
            return IV.Substring(0, 12) + Key + IV.Substring(12, 12) + FinalString;
        }

        //
        // Decrypt data using a symmetric cipher.
        //
        // Returns data in Unicode format ready to decode,
        // or "Error".
        //
        public static string AU(string E)
        {
            //
            // Normal use; use the embedded IV and key; also split the encrypted data.
            //
            try
            {
                byte[] IV = System.Convert.FromBase64String(E.Substring(0, 12) + E.Substring(56, 12)); // combine parts of the IV from their locations within the string
                byte[] EKey = System.Convert.FromBase64String(E.Substring(12, 44));
                byte[] EData = System.Convert.FromBase64String(E.Substring(68));
                ICryptoTransform AESDecrypt;
                RijndaelManaged RM = new RijndaelManaged() { Padding = PaddingMode.ISO10126 };
                AESDecrypt = RM.CreateDecryptor(EKey, IV); // Extract embedded Key and IV.
                MemoryStream MemStream = new MemoryStream();
                CryptoStream CryptoStream = new CryptoStream(MemStream, AESDecrypt, CryptoStreamMode.Write);
                CryptoStream.Write(EData, 0, EData.Length);
                CryptoStream.FlushFinalBlock();
                byte[] UnencryptedData = MemStream.ToArray();
                MemStream.Close();
                CryptoStream.Close();
                return Encoding.Unicode.GetString(UnencryptedData, 0, UnencryptedData.Length);
            }
            catch
            {
                return "Error";
            }

        }

        //
        // Get certificates from a file; a simple interface to
        // the X509 certificate stuff.
        // returns certificate object.
        //
        public static X509Certificate2 GC(String FileName, String Password)
        {
            try
            {
                return new X509Certificate2(FileName, Password);
            }
            catch { return null; }
        }

    }
}
