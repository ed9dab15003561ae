namespace OBRIVIA.Utilities.Cryptography
{
    public enum eEncryptAlgorithm
    {
        Des = 1,

    }
}
