/*
 * Calls two of the procedures directly, without the example runner: one asserts fixed hex digests
 * for a string and for SqlString.Null, and the other checks that the password changes the cipher,
 * then decrypts the cipher independently with AES.
 */
using System;
using System.Data.SqlTypes;
using System.IO;
using System.Runtime.InteropServices;
using System.Security.Cryptography;
using System.Text;
using Xunit;

public class ProcedureTests
{
    [Fact]
    public void MD5GivesTheDigestInHexAndHashesNullAsItsText()
    {
        SqlString hash = default;
        spMD5VB.StoredProcedures.MD5("abc", ref hash);
        Assert.Equal("900150983CD24FB0D6963F7D28E17F72", hash.Value);
        spMD5VB.StoredProcedures.MD5(SqlString.Null, ref hash);
        Assert.Equal("BBB93EF26E3C101FF11CDD21CAB08A94", hash.Value);
    }

    [Fact]
    public void RijndaelEncryptDecryptsWithTheKeyDerivedFromThePassword()
    {
        // The cipher of "Hello World!" under "password" holds a lone UTF-16 surrogate, which must
        // reach the caller unchanged.
        SqlString encrypted = default, other = default;
        spRijndaelVB.StoredProcedures.RijndaelEncrypt("Hello World!", "password", ref encrypted);
        spRijndaelVB.StoredProcedures.RijndaelEncrypt("Hello World!", "passwort", ref other);
        Assert.NotEqual(encrypted.GetUnicodeBytes(), other.GetUnicodeBytes());

        // The key and IV come from one derive stream, 32 bytes then 16, so swapping the two calls
        // would change both.
        var derived = new PasswordDeriveBytes("password", Encoding.ASCII.GetBytes("8"));
        using var aes = Aes.Create();
        var decryptor = aes.CreateDecryptor(derived.GetBytes(32), derived.GetBytes(16));
        using var stream = new CryptoStream(
            new MemoryStream(MemoryMarshal.AsBytes(encrypted.Value.AsSpan()).ToArray()), decryptor, CryptoStreamMode.Read);
        Assert.Equal("Hello World!", new StreamReader(stream, Encoding.Unicode).ReadToEnd());
    }
}
