using System;
using System.Security.Cryptography;

namespace Telbebex.DeliveryPro.Common.Cryptography
{
    /// <summary>
    /// The delivery settings' and passwords' encryption: the program's Crypto (Telbebex.Common),
    /// so a password saved by the program's Users screen matches.
    /// </summary>
    public static class Crypto
    {
        public static string EncryptText(string text)
        {
            return Telbebex.Common.Crypto.EncryptText(text);
        }

        /// <summary>
        /// A value never encrypted (null, empty, or plain text in a settings file) is read as it is.
        /// </summary>
        public static string DecryptText(string text)
        {
            try
            {
                return string.IsNullOrEmpty(text) ? text : Telbebex.Common.Crypto.DecryptText(text);
            }
            catch (Exception e) when (e is FormatException || e is CryptographicException)
            {
                return text;
            }
        }
    }
}
