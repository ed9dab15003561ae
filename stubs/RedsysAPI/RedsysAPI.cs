// Stand-in for the Redsys merchant SDK (the card payment gateway's helper class RedsysAPI), which no package registry
// serves. It holds only the two members that 010's RedSys.aspx.vb calls on a payment notification, and does their
// work itself:
// - decodeMerchantParameters: the notification's Ds_MerchantParameters, the Base64 of a UTF-8 JSON text, decoded
//   back to that text;
// - createMerchantSignatureNotif: the signature that the notification must bear (its Ds_Signature): the HMAC-SHA256
//   of the Ds_MerchantParameters text as received, keyed with the merchant's key, in Base64.
// It only decodes and signs: whether a payment was made is what the parameters' Ds_Response says, which it neither
// reads nor changes.
using System;
using System.Security.Cryptography;
using System.Text;

public class RedsysAPI
{
    /// <summary>The JSON text of the merchant parameters (Base64 of its UTF-8 bytes).</summary>
    public string decodeMerchantParameters(string data)
    {
        return Encoding.UTF8.GetString(Convert.FromBase64String(data));
    }

    /// <summary>The signature of a notification's merchant parameters (as received) with the merchant's key.</summary>
    public string createMerchantSignatureNotif(string key, string data)
    {
        using (var hmac = new HMACSHA256(Encoding.UTF8.GetBytes(key)))
        {
            return Convert.ToBase64String(hmac.ComputeHash(Encoding.UTF8.GetBytes(data)));
        }
    }
}
