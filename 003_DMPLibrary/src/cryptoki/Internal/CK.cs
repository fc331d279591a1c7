namespace cryptoki.Internal
{
    /// <summary>
    /// Helpful constant values defined in the PKCS#11 spec, but having
    /// no direct C# equivalent.
    /// </summary>
    internal class CK
    {
        /// <summary>
        /// Value indicating a version or slot count query failed to return any valid
        /// information.
        /// </summary>
        public const uint CK_UNAVAILABLE_INFORMATION = ~0U;
        /// <summary>
        /// Value indicating that time-restricted actions can now be performed forever.
        /// </summary>
        public const uint CK_EFFECTIVELY_INFINITE = 0U;
        /// <summary>
        /// Value for a PKCS session handle that can never correspond to a valid session.
        /// </summary>
        public const uint CK_INVALID_HANDLE = 0U;
    }
}
