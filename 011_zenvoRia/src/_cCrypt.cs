/*
 * Declares the COM-imported interface for a helper that covers Diffie-Hellman steps, random
 * numbers and primes as BSTR strings, SHA1, ArcFour, password hashing, Base64, UTF-8 conversion
 * and four compression pairs. Byte data travels as SAFEARRAYs passed by reference, so the COM side
 * can fill or replace the caller's arrays. Members are bound by vtable order and DispId, so they
 * must not be reordered or renumbered.
 */
using System;
using Microsoft.VisualBasic;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using Microsoft.VisualBasic.CompilerServices;
#pragma warning disable CS0108, CS1591 // Suppress: member hides inherited member; xml comment is missing

namespace zenvoRia
{
	[TypeLibType((System.Int16)4304)]
	[Guid("013236A5-44D3-40C2-851A-10F6D75DEF62")]
	[ComImport]
	public interface _cCrypt
	{
		#region Methoden, die per Metadaten diesem COM Objekt hinzugefügt wurden.

		
		/// <summary>
		/// Neither Diffie-Hellman method takes arguments, so this interface passes them no input,
		/// and each returns a BSTR.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809350)]
		string DiffieHellmanCreatePublicKey();

		
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809351)]
		string DiffieHellmanCreateSharedSecret();

		
		/// <summary>
		/// Numbers here, including CheckPrime's input and GenPrime's result, are carried as strings
		/// rather than integer types.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809353)]
		string CreateRandomNumber([Optional, MarshalAs(UnmanagedType.BStr), In]string Range);

		[return: MarshalAs(UnmanagedType.VariantBool)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809354)]
		bool CheckPrime([MarshalAs(UnmanagedType.BStr), In]string Prime);

		
		/// <summary>
		/// When omitted, OptPrimeDigits is 60, OptPrimeFactorCount 10, OptSmallFactorCheckCount 200
		/// and OptMaxRounds 2, while OptMod4Is3Criterium passes 0. All five are In, Out, so the
		/// call may change them.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809355)]
		string GenPrime([Optional, MarshalAs(UnmanagedType.I4), In, Out, DefaultParameterValue(60)]ref int OptPrimeDigits, [Optional, MarshalAs(UnmanagedType.I4), In, Out, DefaultParameterValue(10)]ref int OptPrimeFactorCount, [Optional, MarshalAs(UnmanagedType.I4), In, Out, DefaultParameterValue(200)]ref int OptSmallFactorCheckCount, [Optional, MarshalAs(UnmanagedType.I4), In, Out, DefaultParameterValue(2)]ref int OptMaxRounds, [Optional, MarshalAs(UnmanagedType.I4), In, Out]ref int OptMod4Is3Criterium);

		
		/// <summary>
		/// The result is a VARIANT rather than a fixed type.
		/// </summary>
		[return: MarshalAs(UnmanagedType.Struct)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809356)]
		object SHA1(ref Array Src, [Optional, In, Out, MarshalAs(UnmanagedType.VariantBool)]ref bool asHexString);

		
		/// <summary>
		/// Returns nothing, and both arrays are by ref, so the callee can change them. Offset
		/// passes 0 when omitted.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809357)]
		void ArcFour(ref Array B, ref Array BK, [Optional, MarshalAs(UnmanagedType.I4), In]int Offset);

		
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809358)]
		string GetHashedPassword([In, Out, MarshalAs(UnmanagedType.BStr)]ref string PassWord);

		
		/// <summary>
		/// Dst is by ref so the callee can allocate or resize it. Pair each compress call with its
		/// matching decompress call.
		/// </summary>
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809359)]
		void ZlibCompress(ref Array BSrc, ref Array BDst);

		
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809360)]
		void ZLibDecompress(ref Array BSrc, ref Array BDst);

		
		/// <summary>
		/// S is In, Out, so the caller's string may change as well as a result being returned.
		/// </summary>
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809361)]
		string Base64Enc([In, Out, MarshalAs(UnmanagedType.BStr)]ref string S);

		
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
		[DispId(1610809362)]
		string Base64Dec([In, Out, MarshalAs(UnmanagedType.BStr)]ref string Base64String);

		[DispId(1610809399)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void FastLZCompress(ref Array BSrc, ref Array BDst);

		[DispId(1610809400)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void FastLZDecompress(ref Array BSrc, ref Array BDst);


		[DispId(1610809401)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		[return: MarshalAs(UnmanagedType.BStr)]
		String UTF8ToVBString(ref Array B);

		[DispId(1610809402)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		Array VBStringToUTF8([In, Out, MarshalAs(UnmanagedType.BStr)] ref String S);
		#endregion

		/// <summary>
		/// Level_0to9 defaults to 4, and DictSizePowerOfTwo defaults to 4194304, which is 2 to the
		/// 22nd power.
		/// </summary>
		[DispId(1610809441)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void LZMAComp(ref Array BSrc, ref Array BDst, [In] Int32 Level_0to9 = 4, [In] Int32 DictSizePowerOfTwo = 4194304);

		[DispId(1610809442)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		void LZMADeComp(ref Array BSrc, ref Array BDst);

		/// <summary>
		/// Unlike the other compression pairs, the gzip pair also returns an Int32.
		/// </summary>
		[DispId(1610809443)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		Int32 GzCompress(ref Array Src, ref Array Dst);


		[DispId(1610809444)]
		[MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
		Int32 GzDecompress(ref Array Src, ref Array Dst);
	}
}
