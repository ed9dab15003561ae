using System;
using System.Security.Cryptography;
using System.Text;
using Resources;


namespace OBRIVIA.Utilities.Cryptography
{
    /// <summary>
    /// Utility methods to encrypt and decrypt a string using several methods
    /// </summary>
    public class Encryption
    {
        #region Fields (3)

        private static string defaultKey = Encryption.getCPU_ID().Substring(0, 8);
        private string myEncryptionIV;
        private string myEncryptionKey;

        #endregion Fields

        #region Constructors (1)

        /// <summary>
        /// EncryptionAlgorithm contructor
        /// </summary>
        public Encryption()
        {
            this.myEncryptionIV = StringPool.GetString1();
        }

        #endregion Constructors

        #region Accessors (1)

        internal string GetKey()
        {
            return this.myEncryptionKey;
        }

        #endregion Accessors

        #region Methods (14)

        /// <summary>
        /// Retorna el identificador de la CPU, para utilizarlo como clave de encriptado.
        /// </summary>
        /// <returns></returns>
		public static string getCPU_ID()
		{
			string cpuId = string.Empty;

			try 
			{ 
				System.Net.NetworkInformation.NetworkInterface[] interfaces = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces(); 
				if (interfaces.Length > 0)
				{ 
					//Utilizamos la MAC Address del primer interfaz de red de la CPU. 
					cpuId = System.Net.NetworkInformation.NetworkInterface.GetAllNetworkInterfaces() [0].GetPhysicalAddress () .ToString (); 


				} 
				if (cpuId == string.Empty)
				{
					//Utilizamos la clave por defecto 
					cpuId = StringPool.GetString0();
				} 
			} 
			catch 
			{ 
				//Si se ha producido alguna excepción por no tener acceso a la MAC Address del interfaz de red, 
				//utilizamos la clave por defecto 
				cpuId = StringPool.GetString0();
			} 
			return cpuId;
		}


        /// <summary>
        /// Creates the cryptographic program
        /// </summary>
        /// <returns></returns>
        private ICryptoTransform createEncryptor()
        {
            DESCryptoServiceProvider cryptoProvider = new DESCryptoServiceProvider();
            cryptoProvider.IV = Encoding.UTF8.GetBytes(this.myEncryptionIV);
            cryptoProvider.Mode = CipherMode.CBC;
            if (this.myEncryptionKey != "")
            {
                cryptoProvider.Key = Encoding.UTF8.GetBytes(this.myEncryptionKey);
            }
            this.myEncryptionKey = Encoding.UTF8.GetString(cryptoProvider.Key);

            return cryptoProvider.CreateEncryptor();
        }



        /// <summary>
        /// Creates the decytography program
        /// </summary>
        /// <returns></returns>
        private ICryptoTransform createDecryptor()
        {
            DESCryptoServiceProvider cryptoProvider = new DESCryptoServiceProvider();
            cryptoProvider.Mode = CipherMode.CBC;
            return cryptoProvider.CreateDecryptor(Encoding.UTF8.GetBytes(this.myEncryptionKey), Encoding.UTF8.GetBytes(this.myEncryptionIV));
        }



        /// <summary>
        /// Encrypt a string
        /// </summary>
        /// <param name="aData">String to encrypt</param>
        /// <returns></returns>
        public string Encrypt(string aData)
        {
            return this.Encrypt(aData, defaultKey);
        }



        // Encrypt a string using a certain Key
        public string Encrypt(string aData, string aKey)
        {
            return this.EncryptData(aData, aKey);
        }


        private string EncryptData(string aData, string aKey)
        {
            System.IO.MemoryStream memStream = null;
            System.Security.Cryptography.ICryptoTransform encryptor = null;
            System.Security.Cryptography.CryptoStream cryptoStream = null;

            try
            {
                if ((aData != null) && (aKey != null))
                {
                    this.myEncryptionKey = aKey;

                    memStream = new System.IO.MemoryStream();
                    encryptor = this.createEncryptor();

                    cryptoStream = new System.Security.Cryptography.CryptoStream(
                        memStream, encryptor, System.Security.Cryptography.CryptoStreamMode.Write);
                    byte[] KaosClearData = System.Text.Encoding.UTF8.GetBytes(aData);
                    cryptoStream.Write(KaosClearData, 0, KaosClearData.Length);
                    cryptoStream.FlushFinalBlock();

                    return System.Convert.ToBase64String(memStream.ToArray());
                }
                else
                {
                    return "";
                }
            }
            catch (Exception ex)
            {
                // Something Exceptionally bad has happened (.Net bad, not user)
                throw new System.InvalidOperationException(StringPool.GetString3(), ex);
            }
            finally
            {
                // Make sure the internal resources of this class get released
                if (cryptoStream != null) cryptoStream.Close();
                if (memStream != null) memStream.Dispose();
            }
        }


        /// <summary>
        /// Determine if a string is encrypted or not.
        /// </summary>
        /// <param name="aData"></param>
        /// <returns></returns>
        /// <remarks>Its not perfect, but it does a first-pass test to check if the text is 
        /// already encrypted; however, this method will not detect a regular string that is 
        /// still encrypted and unchanged but the EncryptionKey changed.</remarks>
        public bool IsEncrypted(string aData)
        {
            try
            {
                // Need data to check.                 
                if ((aData == null) || (aData.Length == 0))
                    return false;

                // Base-64 encoded string must be equally divisible by four.  
                // Even with padding...
                if ((aData.Length % 4) != 0)
                    return false;

                // Does it have non-base-64 characters,
                // perhaps spaces...a very good test...
                System.Text.RegularExpressions.Regex oWhitespaceRegEx = new System.Text.RegularExpressions.Regex(StringPool.GetString4());
                if (oWhitespaceRegEx.Match(aData).Length > 0)
                    return false;

                //Is it compatible with Base64 decoding ?                
                this.Decrypt(aData, defaultKey);

            }
            catch
            {
                //No? Did the decryption go bad?                 

                return false;
            }


            return true;
        }


        /// <summary>
        /// Decript a string
        /// </summary>
        /// <param name="aData">String to Decrypt</param>
        /// <returns></returns>
        /// <remarks>Data must be properly padded on end.  Algo will not complete decrypt properly 
        /// with extra character data at end or the CriticalEncryptionKey being different.</remarks>
        public string DeCrypt(string aData)
        {
            return this.Decrypt(aData, defaultKey);
        }


        /// <summary>
        /// Decript a string using a certain key
        /// </summary>
        /// <param name="aData">String to Decrypt</param>
        /// <returns></returns>
        /// <remarks>Data must be properly padded on end.  Algo will not complete decrypt properly 
        /// with extra character data at end or the CriticalEncryptionKey being different.</remarks>
        public string DeCrypt(string aData, string aKey)
        {
            return this.Decrypt(aData, aKey);
        }


        private string Decrypt(string aData, string aKey)
        {

            if (aData == "")
            {
                //If its empty, no sense wasting our time. 
                return "";
            }

            aData = aData.Replace(StringPool.GetString5(), StringPool.GetString6());
            this.myEncryptionKey = aKey;

            // The memory stream to hold the bytes after decryption...
            System.IO.MemoryStream memStream = new System.IO.MemoryStream();
            System.Security.Cryptography.ICryptoTransform decryptor = this.createDecryptor();
            System.Security.Cryptography.CryptoStream cryptoStream =
                new System.Security.Cryptography.CryptoStream(
                memStream, decryptor, System.Security.Cryptography.CryptoStreamMode.Write);
            byte[] KaosData = System.Convert.FromBase64String(aData);

            // Note that this does not return a proper exception 
            // the cryptotransform because the exception is actually
            // raised during the FlushFinalBlock method.
            try
            {
                cryptoStream.Write(KaosData, 0, KaosData.Length);
            }
            catch (Exception ex)
            {
                throw new System.InvalidOperationException(StringPool.GetString7(), ex);
            }


            cryptoStream.FlushFinalBlock();


            cryptoStream.Close();
            cryptoStream.Dispose();
            memStream.Dispose();

            //We return the obtained string to plain text string. 
            return Encoding.UTF8.GetString(memStream.ToArray());
        }



        /// <summary>
        /// Decript HTML string using a certain key
        /// </summary>
        /// <param name="aData">HTML String to Decrypt</param>
        /// <param name="aKey">Key used to decrypt</param>
        /// <returns></returns>
        /// <remarks>Data must be properly padded on end.  Algo will not complete decrypt properly 
        /// with extra character data at end or the CriticalEncryptionKey being different.</remarks>
        public string DeCryptHTML(string aData, string aKey)
        {
			string result;
			result = aData.Replace(StringPool.GetString5(), StringPool.GetString6());
			System.Web.HttpUtility.HtmlDecode(aData);
			result = this.Decrypt(result, aKey);
			if (result != "")
			{
				result = result.Replace(StringPool.GetString8(), StringPool.GetString9());
				result = result.Replace(StringPool.GetString10(), StringPool.GetString11());
				result = result.Replace(StringPool.GetString12(), StringPool.GetString13());
				result = result.Replace(StringPool.GetString14(), StringPool.GetString15());
				result = result.Replace(StringPool.GetString16(), StringPool.GetString17());
				result = result.Replace(StringPool.GetString18(), StringPool.GetString19());
				result = result.Replace(StringPool.GetString20(), StringPool.GetString21());
				result = result.Replace(StringPool.GetString22(), StringPool.GetString23());
				result = result.Replace(StringPool.GetString24(), StringPool.GetString25());
				result = result.Replace(StringPool.GetString26(), StringPool.GetString27());
                return result;
			}
			else
			{
				return result;
			}
        }



        /// <summary>
        /// Decript HTML string 
        /// </summary>
        /// <param name="aData">HTML String to Decrypt</param>

        /// <returns></returns>
        /// <remarks>Data must be properly padded on end.  Algo will not complete decrypt properly 
        /// with extra character data at end or the CriticalEncryptionKey being different.</remarks>
        public string DeCryptHTML(string aData)
        {
            return this.DeCryptHTML(aData, defaultKey);
        }
        /// <summary>
        /// Encrypt a HTML string using a certain key
        /// </summary>
        /// <param name="aData">String to Encrypt</param>
        /// <param name="aKey">Key used</param>
        /// <returns></returns>
        public string EncryptHTML(string aData, string aKey)
        {
			if (aData == null)
			{
				aData = "";
			}
			else if (aData != "")
			{
				aData = aData.Replace(StringPool.GetString9(), StringPool.GetString8());
				aData = aData.Replace(StringPool.GetString11(), StringPool.GetString10());
				aData = aData.Replace(StringPool.GetString13(), StringPool.GetString12());
				aData = aData.Replace(StringPool.GetString15(), StringPool.GetString14());
				aData = aData.Replace(StringPool.GetString17(), StringPool.GetString16());
				aData = aData.Replace(StringPool.GetString19(), StringPool.GetString18());
				aData = aData.Replace(StringPool.GetString21(), StringPool.GetString20());
				aData = aData.Replace(StringPool.GetString23(), StringPool.GetString22());
				aData = aData.Replace(StringPool.GetString25(), StringPool.GetString24());
				aData = aData.Replace(StringPool.GetString27(), StringPool.GetString26());
			}
			return System.Web.HttpUtility.HtmlEncode(this.EncryptData(aData, aKey));
        }



        /// <summary>
        /// Encrypt a HTML string using the default key
        /// </summary>
        /// <param name="aData">String to Encrypt</param>
        /// <returns></returns>
        public string EncryptHTML(string aData)
        {
            return this.EncryptHTML(aData, defaultKey);
        }



        #endregion Methods
    }
}
