namespace Telbebex.DeliveryPro.Common.Cryptography
{
    /// <summary>
    /// The delivery settings' name for the program's Crypto (Telbebex.Common), whose scheme the
    /// stored values are kept in.
    /// </summary>
    public static class Crypto
    {
        public static string EncryptText(string text)
        {
            return Telbebex.Common.Crypto.EncryptText(text);
        }

        public static string DecryptText(string text)
        {
            return Telbebex.Common.Crypto.DecryptText(text);
        }
    }
}
