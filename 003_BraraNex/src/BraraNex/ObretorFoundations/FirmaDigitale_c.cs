/*
 * Computes one MD5 digest over three strings taken in order, each encoded with the system default
 * code page, and returns it as Base64 text. The three byte arrays are fed to MD5 as one continuous
 * stream, so the result depends only on their concatenation.
 */
using System;
using System.Text;
using System.Security.Cryptography;

namespace BraraNex.ObretorFoundations
{
    public class FirmaDigitale_c
    {
        public static string Hash(string str1, string str2, string str3)
        {
            byte[] byteArray1 = Encoding.GetEncoding(0).GetBytes(str1);
            byte[] byteArray2 = Encoding.GetEncoding(0).GetBytes(str2);
            byte[] byteArray3 = Encoding.GetEncoding(0).GetBytes(str3);
            MD5 md5 = MD5.Create();
            md5.TransformBlock(byteArray1, 0, byteArray1.Length, byteArray1, 0);
            md5.TransformBlock(byteArray2, 0, byteArray2.Length, byteArray2, 0);
            md5.TransformFinalBlock(byteArray3, 0, byteArray3.Length);
            byte[] hashBytes = md5.Hash;
            return Convert.ToBase64String(hashBytes);
        }
    }
}
