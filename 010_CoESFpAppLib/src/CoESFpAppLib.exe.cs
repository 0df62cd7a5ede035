/*
 * Declares a fingerprint COM component to .NET as a creatable class and the dual interface it
 * exposes. The interface covers feature extraction from an image, feature matching, saving an
 * image to a file, building a template, size queries and error text. Every method is extern, so
 * the runtime forwards each call to the COM object and converts arguments: arrays travel as
 * System.Array and strings as BSTRs.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;
using CoESFpAppLib;

namespace CoESFpAppLib
{
	/// <summary>
	/// Names the interface the object raises events through; the class also implements the .NET
	/// event interface so handlers can be attached.
	/// </summary>
	[ComSourceInterfaces("CoESFpAppLib._IESFpAppEvents\0\0")]
	[ClassInterface(ClassInterfaceType.None)]
	[Guid("B30E31B7-8F49-452E-9157-5E8CE5B42FAD")]
	[TypeLibType(TypeLibTypeFlags.FCanCreate)]
	[ComImport]
	public class ESFpAppClass : CoESFpAppLib.IESFpApp, CoESFpAppLib.ESFpApp, CoESFpAppLib._IESFpAppEvents_Event
	{
		/// <summary>
		/// DispIds here match those on IESFpApp, so late-bound and early-bound callers reach the
		/// same member.
		/// </summary>
		[DispId(1)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetFpFeatureFromImage([In] ref Array fpImage, out Array fpFeature);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(2)]
		public virtual extern int MatchFpFeatures([In] ref Array fpFeature1, [In] int userNum, [In] ref Array fpFeature2);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		public virtual extern int SaveFpImageToFile([In] ref Array fpImage, [MarshalAs(UnmanagedType.BStr), In] String fileNameOrPath);
		
		[DispId(4)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		[return: MarshalAs(UnmanagedType.BStr)]
		public virtual extern String GetLastError();
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern int GetFpTemplate([In] ref Array features, out Array data);
		
		[DispId(6)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		public virtual extern void GetSize(out int imageX, out int imageY, out int templateSize);
	}

	/// <summary>
	/// Interface id; the dual flag allows calls either through the vtable or through IDispatch.
	/// </summary>
	[Guid("D218B558-0973-4198-9209-B76E278D2561")]
	[TypeLibType(TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
	[ComImport]
	public interface IESFpApp
	{
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(1)]
		int GetFpFeatureFromImage([In] ref Array fpImage, out Array fpFeature);
		
		[DispId(2)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int MatchFpFeatures([In] ref Array fpFeature1, [In] int userNum, [In] ref Array fpFeature2);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(3)]
		int SaveFpImageToFile([In] ref Array fpImage, [MarshalAs(UnmanagedType.BStr), In] String fileNameOrPath);
		
		[DispId(4)]
		[return: MarshalAs(UnmanagedType.BStr)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		String GetLastError();
		
		[DispId(5)]
		[MethodImpl(MethodImplOptions.InternalCall)]
		int GetFpTemplate([In] ref Array features, out Array data);
		
		[MethodImpl(MethodImplOptions.InternalCall)]
		[DispId(6)]
		void GetSize(out int imageX, out int imageY, out int templateSize);
	}

}
