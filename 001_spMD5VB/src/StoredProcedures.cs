/*
 * Exposes a SQL Server CLR stored procedure that hashes a string's UTF-8 bytes with MD5 and
 * returns the hex digest through the ref output parameter.
 */
using System;
using System.Data;
using System.Data.SqlClient;
using System.Data.SqlTypes;
using System.Security.Cryptography;
using System.Text;

namespace spMD5VB
{
    public class StoredProcedures
    {
        [Microsoft.SqlServer.Server.SqlProcedure]
        public static void MD5(SqlString strInput, ref SqlString hash)
        {
            MD5CryptoServiceProvider provider =
            new MD5CryptoServiceProvider();
            UTF8Encoding enc = new UTF8Encoding();
            byte[] bs = provider.ComputeHash(enc.GetBytes(strInput.ToString()));
            // The 16-byte MD5 digest becomes 32 uppercase hex characters.
            hash = Convert.ToHexString(bs);
        }
    }
}
