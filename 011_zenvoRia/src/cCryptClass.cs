/*
 * Declares a managed proxy for a COM class that offers string and byte-array routines: random
 * numbers, prime generation and checking, hashing, a stream cipher, Base64, UTF-8 conversion and
 * several compression formats. Creating a cCryptClass asks COM for the object registered under the
 * class GUID. No member has a managed body; the runtime forwards each call to that object. Strings
 * cross as BSTRs and byte buffers as ref Array, so results can come back through the arguments as
 * well as the return value. Each DispId here must match the one on the same member of the
 * interfaces it implements.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using zenvoRia;

namespace zenvoRia
{
    /// <summary>
    /// ClassInterfaceType.None stops the runtime from generating a class interface, so COM clients
    /// reach these members only through the implemented interfaces. FCanCreate marks the type as
    /// creatable with new.
    /// </summary>
    [ComImport]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("741559C1-D8EE-4EF9-82CE-E06F07C072EC")]
    public class cCryptClass : _cCrypt, cCrypt
    {
        /// <summary>
        /// InternalCall with the Runtime code type leaves the body to the interop layer. Because
        /// PreserveSig is not set, a failing HRESULT from the server is thrown as an exception
        /// instead of being returned.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string DiffieHellmanCreatePublicKey();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809351)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string DiffieHellmanCreateSharedSecret();

        /// <summary>
        /// Range and the result are BSTR strings, so numbers cross this boundary as text rather
        /// than as numeric types. Range is marked optional and may be left out.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809353)]
        public extern virtual string CreateRandomNumber([In][Optional][MarshalAs(UnmanagedType.BStr)] string Range);

        [DispId(1610809354)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual bool CheckPrime([In][MarshalAs(UnmanagedType.BStr)] string Prime);

        /// <summary>
        /// All five arguments are ref and In/Out, so the server may write values back into the
        /// caller's variables. The defaults 60, 10, 200 and 2 apply only when an argument is
        /// omitted; OptMod4Is3Criterium declares no default value.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GenPrime([In][Optional][Out][DefaultParameterValue(60)] ref int OptPrimeDigits, [In][Out][Optional][DefaultParameterValue(10)] ref int OptPrimeFactorCount, [Out][Optional][DefaultParameterValue(200)][In] ref int OptSmallFactorCheckCount, [Optional][In][DefaultParameterValue(2)][Out] ref int OptMaxRounds, [In][Optional][Out] ref int OptMod4Is3Criterium);

        /// <summary>
        /// The return is marshaled as a VARIANT into object, so its managed type is whatever the
        /// server places there. Callers should test the type before casting.
        /// </summary>
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(1610809356)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual object SHA1([In][Out] ref Array Src, [In][Out][Optional] ref bool asHexString);

        /// <summary>
        /// The method returns nothing, so any output can only come back through B or BK. Both are
        /// In/Out and may be changed in place.
        /// </summary>
        [DispId(1610809357)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void ArcFour([In][Out] ref Array B, [In][Out] ref Array BK, [In][Optional] int Offset);

        [DispId(1610809358)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string GetHashedPassword([In][Out][MarshalAs(UnmanagedType.BStr)] ref string PassWord);

        /// <summary>
        /// BDst is passed by ref and In/Out, so the server may replace the array. Read the caller's
        /// variable after the call instead of keeping an earlier reference to the buffer.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809359)]
        public extern virtual void ZlibCompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809360)]
        public extern virtual void ZLibDecompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [DispId(1610809361)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public extern virtual string Base64Enc([In][Out][MarshalAs(UnmanagedType.BStr)] ref string S);

        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string Base64Dec([MarshalAs(UnmanagedType.BStr)][Out][In] ref string Base64String);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809399)]
        public extern virtual void FastLZCompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [DispId(1610809400)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void FastLZDecompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [DispId(1610809401)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual string UTF8ToVBString([In][Out] ref Array B);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809402)]
        public extern virtual Array VBStringToUTF8([In][Out][MarshalAs(UnmanagedType.BStr)] ref string S);

        /// <summary>
        /// When omitted, the level is 4 and the dictionary size is 4194304, which is 2 to the 22nd
        /// power, or 4 MiB.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809441)]
        public extern virtual void LZMAComp([In][Out] ref Array BSrc, [In][Out] ref Array BDst, [In] int Level_0to9 = 4, [In] int DictSizePowerOfTwo = 4194304);

        [DispId(1610809442)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual void LZMADeComp([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        /// <summary>
        /// Unlike the other compressors, which return void, this pair returns an int alongside the
        /// Dst buffer they write.
        /// </summary>
        [DispId(1610809443)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public extern virtual int GzCompress([In][Out] ref Array Src, [In][Out] ref Array Dst);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809444)]
        public extern virtual int GzDecompress([In][Out] ref Array Src, [In][Out] ref Array Dst);
    }
}
