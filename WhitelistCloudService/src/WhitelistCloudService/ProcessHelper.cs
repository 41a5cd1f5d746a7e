/*
 * Checks a file's Authenticode signature through WinVerifyTrust, with no UI and no revocation
 * check. WinTrust.Verify builds the unmanaged file record, points the trust data at it, calls the
 * API and frees the record. Cryptography.VerifyFile turns the raw HRESULT into a VerifyResult, and
 * SignatureVerifier.VerifySignature reduces it to trusted or not.
 */
using System;
using System.Runtime.InteropServices;
using ProcessHelper.Native.Extensions;

namespace ProcessHelper.Native.Extensions
{
    /// <summary>WinVerifyTrust (wintrust.dll): checks a file's embedded Authenticode signature, without UI.</summary>
    public static class WinTrust
    {
        /// <summary>
        /// WINTRUST_ACTION_GENERIC_VERIFY_V2, the policy that verifies Authenticode signatures.
        /// </summary>
        private static readonly Guid GenericVerifyV2 = new Guid("00AAC56B-CD44-11d0-8CC2-00C04FC295EE");

        [StructLayout(LayoutKind.Sequential, CharSet = CharSet.Unicode)]
        private class WINTRUST_FILE_INFO
        {
            /// <summary>
            /// Set from the marshalled size so the API can tell which layout it received.
            /// </summary>
            public int cbStruct = Marshal.SizeOf(typeof(WINTRUST_FILE_INFO));
            public string pcwszFilePath;
            public IntPtr hFile;
            public IntPtr pgKnownSubject;
        }

        [StructLayout(LayoutKind.Sequential)]
        private class WINTRUST_DATA
        {
            public int cbStruct = Marshal.SizeOf(typeof(WINTRUST_DATA));
            public IntPtr pPolicyCallbackData;
            public IntPtr pSIPClientData;
            public int dwUIChoice = 2;          // WTD_UI_NONE
            public int fdwRevocationChecks;     // WTD_REVOKE_NONE
            public int dwUnionChoice = 1;       // WTD_CHOICE_FILE
            public IntPtr pFile;
            /// <summary>
            /// 0 is WTD_STATEACTION_IGNORE: no state is kept, so no second call is needed to
            /// release it.
            /// </summary>
            public int dwStateAction;
            public IntPtr hWVTStateData;
            public IntPtr pwszURLReference;
            public int dwProvFlags;
            public int dwUIContext;
        }

        /// <summary>
        /// LPStruct passes the GUID by pointer, and the WINTRUST_DATA class is marshalled as a
        /// pointer to its fields, matching the native signature.
        /// </summary>
        [DllImport("wintrust.dll", CharSet = CharSet.Unicode)]
        private static extern uint WinVerifyTrust(IntPtr hwnd, [MarshalAs(UnmanagedType.LPStruct)] Guid pgActionID, WINTRUST_DATA pWVTData);

        /// <summary>WinVerifyTrust's answer for the file: 0 when its signature is trusted, else the HRESULT.</summary>
        public static uint Verify(string fileName)
        {
            IntPtr file = Marshal.AllocHGlobal(Marshal.SizeOf(typeof(WINTRUST_FILE_INFO)));
            try
            {
                // fDeleteOld is false because the freshly allocated block holds no earlier
                // structure to free.
                Marshal.StructureToPtr(new WINTRUST_FILE_INFO { pcwszFilePath = fileName }, file, false);
                return WinVerifyTrust(IntPtr.Zero, GenericVerifyV2, new WINTRUST_DATA { pFile = file });
            }
            finally
            {
                // Frees the unmanaged copy of the path string that StructureToPtr made; it must
                // run before FreeHGlobal releases the block that points to it.
                Marshal.DestroyStructure(file, typeof(WINTRUST_FILE_INFO));
                Marshal.FreeHGlobal(file);
            }
        }
    }
}

namespace ProcessHelper.Native
{
    /// <summary>
    /// The enum's own numbering, not the HRESULTs that VerifyFile maps onto it.
    /// </summary>
    public enum VerifyResult
    {
        Unknown = 0,
        NoSignature = 1,
        Trusted = 2,
        Expired = 3,
        Revoked = 4,
        Distrust = 5,
        SecuritySettings = 6,
        BadSignature = 7
    }

    public static class Cryptography
    {
        /// <summary>The state of the file's signature, from WinVerifyTrust.</summary>
        public static VerifyResult VerifyFile(string fileName)
        {
            // The HRESULT arrives as uint, so -2146762496 is matched as 0x800B0100; any code not
            // listed gives Unknown.
            switch (WinTrust.Verify(fileName))
            {
                case 0: return VerifyResult.Trusted;
                case 0x800B0100: return VerifyResult.NoSignature;       // TRUST_E_NOSIGNATURE
                case 0x800B0101: return VerifyResult.Expired;           // CERT_E_EXPIRED
                case 0x800B010C: return VerifyResult.Revoked;           // CERT_E_REVOKED
                case 0x800B0111: return VerifyResult.Distrust;          // TRUST_E_EXPLICIT_DISTRUST
                case 0x80092026: return VerifyResult.SecuritySettings;  // CRYPT_E_SECURITY_SETTINGS
                case 0x80096010: return VerifyResult.BadSignature;      // TRUST_E_BAD_DIGEST
                default: return VerifyResult.Unknown;
            }
        }
    }
}

namespace ProcessHelper
{
    public static class SignatureVerifier
    {
        /// <summary>Whether the file's Authenticode signature is trusted.</summary>
        public static bool VerifySignature(string fileName)
        {
            // Only 0 counts, so an unsigned, expired or revoked file gives false.
            return WinTrust.Verify(fileName) == 0;
        }
    }
}
