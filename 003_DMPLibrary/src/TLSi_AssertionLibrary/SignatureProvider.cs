namespace TLSi_AssertionLibrary
{
    /// <summary>
    /// Signs the canonical SignedInfo of an assertion: the subclass gives the signature (base64),
    /// the KeyInfo content and the signature algorithm's URI.
    /// </summary>
    public abstract class SignatureProvider
    {
        protected abstract string sign(string dataToSign);

        protected abstract string KeyInfoContent { get; }

        internal abstract string SignatureAlgorithm { get; }

        internal string Signer(string dataToSign)
        {
            return sign(dataToSign);
        }

        internal string KeyInfo
        {
            get { return KeyInfoContent; }
        }
    }
}
