/*
 * Symmetric string encryption with Rijndael. A key and IV derived from the password turn UTF-16
 * text into Base64 ciphertext, and Base64 ciphertext back into text.
 */
using System;
using System.Text;
using System.Security.Cryptography;
using System.IO;

namespace Welvoro.Comm.Utils
{
    class Crypt
    {
        #region Crypto required methods

        public static string Crypto(string s_Data, string s_Password, bool b_Encrypt)
        {
            byte[] s_Salt = System.Text.Encoding.ASCII.GetBytes( "SALT_PLACEHOLDER" );

            PasswordDeriveBytes s_KeyGenerator = new PasswordDeriveBytes( s_Password, s_Salt );

            Rijndael s_TripleDES = Rijndael.Create( );
            // The key and IV come from consecutive GetBytes calls on one generator, so the first
            // 32 bytes form the key and the next 16 the IV. Changing the order or the sizes makes
            // earlier ciphertext unreadable.
            s_TripleDES.Key = s_KeyGenerator.GetBytes( 32 );
            s_TripleDES.IV = s_KeyGenerator.GetBytes( 16 );

            ICryptoTransform s_Transform = ( b_Encrypt ) ? s_TripleDES.CreateEncryptor( ) : s_TripleDES.CreateDecryptor( );
            MemoryStream s_Memory = new MemoryStream( );
            CryptoStream s_Crypto = new CryptoStream( s_Memory, s_Transform, CryptoStreamMode.Write );
            // Base64 decoding happens before the try, so malformed input throws FormatException
            // instead of returning null.
            byte[] s_Bytes = ( !( b_Encrypt ) ) ? Convert.FromBase64String( s_Data ) : System.Text.Encoding.Unicode.GetBytes( s_Data );

            try
            {
                s_Crypto.Write( s_Bytes, 0, s_Bytes.Length );
                // Close flushes the final padded block into the memory stream, so the array must
                // be read after it.
                s_Crypto.Close( );
                return ( b_Encrypt ) ? Convert.ToBase64String( s_Memory.ToArray( ) ) : System.Text.Encoding.Unicode.GetString( s_Memory.ToArray( ) );
            }
            catch
            {
                // A wrong password or corrupt ciphertext ends here and returns null.
                return null;
            }
        }

        #endregion
    }
}
