/*
 * Packs a download's description into an encrypted query-string token and reads it back. GetLink
 * serializes the public fields to JSON, then encrypts and URL-encodes them into a relative
 * DownloadDocument.aspx link. GetDocumentFromToken decrypts and deserializes such a token.
 */
using OBRIVIA.Utilities.Cryptography;
using Newtonsoft.Json;
using System;
using System.Web;

namespace OBRIVIA.Utilities
{
    [Serializable()]
    public class Download
    {
        public string Path;
        public bool DeleteAfterDownload;
        public DateTime? ExpiredDate;

        /// <summary>
        /// Setting onZoom appends "&amp;onZoom=True". Size is appended only together with onZoom,
        /// so a size passed without onZoom is dropped.
        /// </summary>
        public string GetLink(bool onZoom = false, object size = null)
        {
            Encryption encrypter = new Encryption();
            if (onZoom && !General.Util.IsBlank(size))
            {
                return "../Common/DownloadDocument.aspx?Token=" + HttpUtility.UrlEncode(encrypter.Encrypt(JsonConvert.SerializeObject(this))) + "&onZoom=" + onZoom.ToString() + "&size=" + size.ToString();
            }
            else if (onZoom)
            {
                return "../Common/DownloadDocument.aspx?Token=" + HttpUtility.UrlEncode(encrypter.Encrypt(JsonConvert.SerializeObject(this))) + "&onZoom=" + onZoom.ToString();
            }
            else
                return "../Common/DownloadDocument.aspx?Token=" + HttpUtility.UrlEncode(encrypter.Encrypt(JsonConvert.SerializeObject(this)));
        }

        /// <summary>
        /// No URL decoding happens here, so the caller must pass the token already decoded.
        /// Decryption or JSON failures of the listed kinds return null, and any other exception
        /// propagates.
        /// </summary>
        public static Download GetDocumentFromToken(string Token)
        {
            Encryption encrypter = new Encryption();
            try
            {
                Token = encrypter.DeCrypt(Token);
                return JsonConvert.DeserializeObject<Download>(Token);
            }
            catch (Exception ex) when (ex is FormatException || ex is ArgumentException || ex is System.Security.Cryptography.CryptographicException || ex is JsonException)
            {
                // A token that can't be read matches no document.
                return null;
            }
        }
    }
}
