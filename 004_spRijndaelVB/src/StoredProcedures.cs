/*
 * A SQL Server CLR procedure that encrypts a string with Rijndael under a password-derived key,
 * returning the ciphertext through its ref parameter as a string.
 */
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using Microsoft.SqlServer.Server;
using System.Security.Cryptography;
using System.Text;
using System.IO;
using System.Globalization;
using System.Runtime.InteropServices;

namespace spRijndaelVB
{
    public class StoredProcedures
    {
        [SqlProcedure]
        public static void RijndaelEncrypt(SqlString InputText, SqlString Password, ref SqlString EncryptedData)
        {
            // Encrypt data with Rijndael
            RijndaelManaged rm = new RijndaelManaged();
            byte[] key;
            byte[] IV;
            ICryptoTransform encryptor;
            MemoryStream ms;
            CryptoStream cs;
            byte[] ctBytes;
            byte[] toEncryptedArray;

            toEncryptedArray = InputText.GetUnicodeBytes();
            // The salt is the ASCII digits of the password's length, so the password "secret"
            // gives the salt "6".
            byte[] salt = System.Text.Encoding.ASCII.GetBytes(Password.ToString().Length.ToString());

            PasswordDeriveBytes PasswordDerivedBytes = new PasswordDeriveBytes(Password.ToString(), salt);

            key = PasswordDerivedBytes.GetBytes(32);
            // Successive GetBytes calls continue one derived stream, so taking the key before the
            // IV matters, and swapping them changes both.
            IV = PasswordDerivedBytes.GetBytes(16);

            encryptor = rm.CreateEncryptor(key, IV);
            ms = new MemoryStream();
            cs = new CryptoStream(ms, encryptor, CryptoStreamMode.Write);
            cs.Write(toEncryptedArray, 0, toEncryptedArray.Length);
            // This adds block padding. With 16-byte blocks, 10 characters (20 UTF-16 bytes) become
            // 32 bytes.
            cs.FlushFinalBlock();
            ctBytes = ms.ToArray();

            ms.Close();
            cs.Close();

            // Each byte pair becomes one char, so 32 bytes give 16 characters. The block padding
            // keeps the byte count even.
            EncryptedData = new SqlString(new string(MemoryMarshal.Cast<byte, char>(ctBytes)), CultureInfo.InstalledUICulture.LCID, SqlCompareOptions.None);
        }
    }
}
