/*
 * Declares the COM interface, identified by its own GUID and hidden from type-library browsers,
 * through which the same routines are called. It repeats the methods of cCryptClass with the same
 * DispIds, so callers that bind by dispatch ID land on the same entries. It also adds five string
 * properties named for Diffie-Hellman values. Four of them can be read and written;
 * DiffieHellmanPrivate can only be set. Because the interface is imported, the order of the member
 * declarations fixes the vtable slots. Reordering, inserting or removing a member would misroute
 * calls made through this interface.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia
{
    /// <summary>
    /// No InterfaceType attribute is given, so the runtime treats the interface as dual. It can be
    /// called by vtable slot order or through IDispatch by DispId.
    /// </summary>
    [ComImport]
    [Guid("9D9CF721-41D8-4429-842A-9809A29611E7")]
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    public interface cCrypt___v0
    {
        /// <summary>
        /// The method DispIds start at 1610809350 and skip some numbers, for example 1610809352.
        /// The values must stay identical to those in cCryptClass, or late-bound and early-bound
        /// calls would reach different members.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809350)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DiffieHellmanCreatePublicKey();

        [DispId(1610809351)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string DiffieHellmanCreateSharedSecret();

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809353)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string CreateRandomNumber([MarshalAs(UnmanagedType.BStr)][In][Optional] string Range);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809354)]
        bool CheckPrime([MarshalAs(UnmanagedType.BStr)][In] string Prime);

        /// <summary>
        /// Every argument is ref and In/Out, so the server can overwrite the caller's values. Only
        /// the first four declare defaults: 60, 10, 200 and 2.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809355)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string GenPrime([In][Out][Optional][DefaultParameterValue(60)] ref int OptPrimeDigits, [DefaultParameterValue(10)][In][Out][Optional] ref int OptPrimeFactorCount, [In][Out][Optional][DefaultParameterValue(200)] ref int OptSmallFactorCheckCount, [In][DefaultParameterValue(2)][Out][Optional] ref int OptMaxRounds, [In][Out][Optional] ref int OptMod4Is3Criterium);

        /// <summary>
        /// The property DispIds are a separate block, from 1745027072 to 1745027076. The getter and
        /// setter of each property carry the property's own ID, which is how IDispatch pairs a
        /// property read with a property write.
        /// </summary>
        [DispId(1745027076)]
        string DiffieHellmanPrime
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027076)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027076)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// This getter and setter pair has the same shape as DiffieHellmanPrime. The value crosses
        /// as a BSTR in both directions, so any large number it holds travels as text.
        /// </summary>
        [DispId(1745027075)]
        string DiffieHellmanBase
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027075)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027075)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// Only a setter is declared, so through this interface the value can be written but never
        /// read back.
        /// </summary>
        [DispId(1745027074)]
        string DiffieHellmanPrivate
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027074)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// This property can be both read and set, so a caller can supply the value directly as
        /// well as read it.
        /// </summary>
        [DispId(1745027073)]
        string DiffieHellmanSharedSecret
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027073)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027073)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        [DispId(1745027072)]
        string DiffieHellmanPublic
        {
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027072)]
            [return: MarshalAs(UnmanagedType.BStr)]
            get;
            [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
            [DispId(1745027072)]
            [param: In]
            [param: MarshalAs(UnmanagedType.BStr)]
            set;
        }

        /// <summary>
        /// The VARIANT return means the managed object's type depends on the server. The optional
        /// asHexString argument is In/Out and may come back changed.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        [DispId(1610809356)]
        object SHA1([In][Out] ref Array Src, [In][Out][Optional] ref bool asHexString);

        /// <summary>
        /// Offset is optional but declares no default value. B and BK are both In/Out arrays, and
        /// the void return leaves them as the only outputs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809357)]
        void ArcFour([In][Out] ref Array B, [In][Out] ref Array BK, [In][Optional] int Offset);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809358)]
        string GetHashedPassword([In][Out][MarshalAs(UnmanagedType.BStr)] ref string PassWord);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809359)]
        void ZlibCompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [DispId(1610809360)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void ZLibDecompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        /// <summary>
        /// Both Base64 methods take their string by ref with In/Out, so the caller's variable may
        /// be rewritten by the server as well as the returned string.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809361)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string Base64Enc([In][Out][MarshalAs(UnmanagedType.BStr)] ref string S);

        [DispId(1610809362)]
        [return: MarshalAs(UnmanagedType.BStr)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string Base64Dec([MarshalAs(UnmanagedType.BStr)][In][Out] ref string Base64String);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809399)]
        void FastLZCompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809400)]
        void FastLZDecompress([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        /// <summary>
        /// UTF8ToVBString takes bytes and returns a BSTR. VBStringToUTF8 goes the other way and
        /// returns the bytes as an Array.
        /// </summary>
        [return: MarshalAs(UnmanagedType.BStr)]
        [DispId(1610809401)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        string UTF8ToVBString([In][Out] ref Array B);

        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809402)]
        Array VBStringToUTF8([MarshalAs(UnmanagedType.BStr)][In][Out] ref string S);

        /// <summary>
        /// The defaults are level 4 and a dictionary of 4194304 bytes, which is 2 to the 22nd
        /// power. Both are plain In arguments and are not written back.
        /// </summary>
        [DispId(1610809441)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void LZMAComp([In][Out] ref Array BSrc, [In][Out] ref Array BDst, [In] int Level_0to9 = 4, [In] int DictSizePowerOfTwo = 4194304);

        [DispId(1610809442)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        void LZMADeComp([In][Out] ref Array BSrc, [In][Out] ref Array BDst);

        /// <summary>
        /// These two methods return an int in addition to writing Dst. The other compressors
        /// declared here return void.
        /// </summary>
        [DispId(1610809443)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int GzCompress([In][Out] ref Array Src, [In][Out] ref Array Dst);

        [DispId(1610809444)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        int GzDecompress([In][Out] ref Array Src, [In][Out] ref Array Dst);
    }
}
