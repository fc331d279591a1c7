namespace cryptoki
{
    /// <summary>
    /// The values are consecutive codes, not bits: Certificate | PublicKey gives 3, which reads as
    /// PrivateKey. Compare with ==. HasFlag(Data) is true for every value because Data is 0.
    /// </summary>
    [System.Flags]
    public enum CryptokiClass : uint
    {
        Data = 0x00000000,
        Certificate = 0x00000001,
        PublicKey = 0x00000002,
        PrivateKey = 0x00000003,
        SecretKey = 0x00000004,
        HardwareFeature = 0x00000005,
        DomainParameters = 0x00000006,
        Mechanism = 0x00000007,
        OneTimePasswordKey = 0x00000008,
        /// <summary>
        /// Class codes at or above this value are vendor specific.
        /// </summary>
        VendorDefined = 0x80000000
    }

    public enum CertificateType : uint
    {
        X_509 = 0x00000000,
        X_509_ATTR_CERT = 0x00000001,
        CKC_WTLS = 0x00000002,
        VENDOR_DEFINED = 0x80000000
    }


    public enum CryptokiKeyEnum : int
    {
        CKK_RSA = 0x00000000
    }

    internal enum CK_USER_TYPE: uint
    {
        CKU_SO = 0,
        CKU_USER = 1,
        /// <summary>
        /// Logs in for the single operation that follows only, as PKCS #11 uses it for
        /// re-authentication.
        /// </summary>
        CKU_CONTEXT_SPECIFIC =2
    }

    public struct LibraryInfo
    {
        /// <summary>
        /// Cryptoki interface version number, for compatibility with future revisions of this interface.
        /// </summary>
        public CryptokiVersion CryptokiVersion;

        /// <summary>
        /// ID of the Cryptoki library manufacturer. Must be padded with the blank character (‘ ’).
        /// Should not be null-terminated.
        /// </summary>
        public string ManufacturerID;

        /// <summary>
        /// Character-string description of the library.
        /// Must be padded with the blank character (‘ ’).
        /// Should not be null-terminated.
        /// </summary>
        public string LibraryDescription;

        /// <summary>
        /// Cryptoki library version number.
        /// </summary>
        public CryptokiVersion LibraryVersion;
    };
}
