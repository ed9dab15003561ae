/*
 * Names five cipher algorithm choices, numbered explicitly from one to five.
 */
namespace OBRIVIA.Utilities.Cryptography
{
    public enum eEncryptAlgorithm
    {
        Des = 1,
        TripleDes = 2,
        Rc2 = 3,
        Rijndael = 4,
        Lin = 5,
    }
}
