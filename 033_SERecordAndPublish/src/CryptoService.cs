using System;
using System.IO;
using System.Security.Cryptography;
using System.Text;

namespace SERecordAndPublish
{
    public class CryptoService
    {
        /// <summary>
        /// Fixed 32 byte key which is used to encrypt the activation key information.
        /// </summary>
        private static readonly byte[] m_encryptKey = new byte[32]; // placeholder: supply the real 32 byte key
        /// <summary>
        /// Fixed 16 byte Initialization Vector to be used for encryption.
        /// </summary>
        private static readonly byte[] m_encryptIV = new byte[16]; // placeholder: supply the real 16 byte IV

        /// <summary>
        /// Encrypts the data with the algorithm RijndaelManaged.
        /// </summary>
        /// <param name="stringData">The input string which specifies activation key information to be encoded.</param>
        /// <param name="encryptedData">Returns the encrypted data as byte array.</param>
        /// <returns>Returns 0 if success.</returns>
        internal static int EncryptData(string stringData, out byte[] encryptedData)
        {
            MemoryStream memStreamInput = null;
            CryptoStream cryptoStream = null;
            ICryptoTransform inputTransform = null;
            encryptedData = null;

            try
            {
                UnicodeEncoding unicodeEncoding = new UnicodeEncoding();
                byte[] stringDataBytes = null;
                RijndaelManaged rijndaelManaged = new RijndaelManaged();
                inputTransform = rijndaelManaged.CreateEncryptor(m_encryptKey, m_encryptIV);

                memStreamInput = new MemoryStream();
                cryptoStream = new CryptoStream(memStreamInput, inputTransform, CryptoStreamMode.Write);
                stringDataBytes = unicodeEncoding.GetBytes(stringData);

                cryptoStream.Write(stringDataBytes, 0, stringDataBytes.Length);
                cryptoStream.FlushFinalBlock();

                encryptedData = memStreamInput.ToArray();
            }
            catch (Exception exp)
            {
                throw exp;
            }
            finally
            {
                if (memStreamInput != null)
                    memStreamInput.Close();

                if (cryptoStream != null)
                    cryptoStream.Close();

                if (inputTransform != null)
                    inputTransform.Dispose();
            }
            return 0;
        }
        /// <summary>
        /// Decrypts the encrypted activation key information to readable format.
        /// </summary>
        /// <param name="encryptedData">The encrypted activation key information as byte array.</param>
        /// <param name="decryptedString">Returns the decrypted activation key as string which is readable format.</param>
        /// <returns>Returns 0 if success.</returns>
        internal static int DecryptData(byte[] encryptedData, out string decryptedString)
        {
            MemoryStream memStreamInput = null;
            CryptoStream cryptoStream = null;
            ICryptoTransform inputTransform = null;
            decryptedString = null;

            try
            {
                Encoding encoding = null;
                encoding = new UnicodeEncoding();

                byte[] decryptDataBytes = null;
                RijndaelManaged rijndaelManaged = new RijndaelManaged();
                inputTransform = rijndaelManaged.CreateDecryptor(m_encryptKey, m_encryptIV);

                memStreamInput = new MemoryStream(encryptedData);
                cryptoStream = new CryptoStream(memStreamInput, inputTransform, CryptoStreamMode.Read);

                decryptDataBytes = new byte[encryptedData.Length];
                cryptoStream.Read(decryptDataBytes, 0, decryptDataBytes.Length);

                decryptedString = encoding.GetString(decryptDataBytes).TrimEnd('\0');
            }
            catch (Exception exp)
            {
                throw exp;
            }
            finally
            {
                if (memStreamInput != null)
                    memStreamInput.Close();

                if (cryptoStream != null)
                    cryptoStream.Close();

                if (inputTransform != null)
                    inputTransform.Dispose();
            }

            return 0;
        }
    }
}
