/*
 * Declares COM interop types that let managed code call into a COM library and receive its
 * callbacks. The IDispatch-only interfaces (TCP client, TCP server, timer, UDP) describe callback
 * sets that a COM object fires, and the ComVisible(false) delegates give managed handlers the same
 * parameter lists. The dual interfaces describe objects the managed side calls: an attribute, an
 * attribute list, a code-page mapping, a keyed collection and a column list. None of these types
 * has a managed body because the runtime generates the call stubs, so each signature, GUID and
 * DispId has to agree with the COM type library.
 */
namespace zenvoRia
{
    using System;
    using System.Collections;
    using System.Collections.Generic;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    using ADODB;

    /// <summary>
    /// The GUID is the interface ID used in QueryInterface. Because the interface is
    /// IDispatch-only, every call goes through IDispatch::Invoke keyed by DispId, so the DispId
    /// values matter and the member order here does not. FNonExtensible declares that the object
    /// exposes no dispatch members beyond these.
    /// </summary>
    [Guid("ED7017B8-75CF-4103-8180-DD8E858BD870"), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible)]
    public interface __cTCPClient
    {
        /// <summary>
        /// InternalCall with MethodCodeType.Runtime leaves the body to the runtime's COM stub.
        /// PreserveSig passes the signature through as written instead of rewriting it around an
        /// HRESULT return.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void TCPConnect([In] int hSocket);
        [DispId(2), MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void TCPDisConnect([In] int hSocket);
        /// <summary>
        /// Both arguments after the socket handle are passed by value ([In]), so a handler cannot
        /// change what the COM source sees.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        void DataArrival([In] int hSocket, [In] int BytesTotal, [In] bool FirstBufferAfterOverflow);
        /// <summary>
        /// The string is an in/out BSTR passed by reference, so a sink that assigns ErrString hands
        /// the new text back to the COM caller when the call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void SockError([In] int hSocket, [MarshalAs(UnmanagedType.BStr), In, Out] ref string ErrString);
    }

    /// <summary>
    /// Each delegate mirrors one dispinterface method parameter for parameter; this one matches
    /// DataArrival at DispId 3. ComVisible(false) keeps it out of any exported type library, so it
    /// serves only managed subscribers.
    /// </summary>
    [ComVisible(false)]
    public delegate void __cTCPClient_DataArrivalEventHandler([In] int hSocket, [In] int BytesTotal, [In] bool FirstBufferAfterOverflow);

    [ComVisible(false)]
    public delegate void __cTCPClient_TCPConnectEventHandler([In] int hSocket);

    [ComVisible(false)]
    public delegate void __cTCPClient_TCPDisConnectEventHandler([In] int hSocket);

    /// <summary>
    /// These callbacks share DispIds 2 to 4 and their signatures with the client set, and
    /// TCPAccepted takes slot 1. Invoke dispatches by number, so renaming a method does not change
    /// which call it receives, but changing a DispId does.
    /// </summary>
    [Guid("45768E0E-C203-491F-926D-15D22EBC5155"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cTCPServer
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void TCPAccepted([In] int hSocket);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void TCPDisConnect([In] int hSocket);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(3)]
        void DataArrival([In] int hSocket, [In] int BytesTotal, [In] bool FirstBufferAfterOverflow);
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(4)]
        void SockError([In] int hSocket, [MarshalAs(UnmanagedType.BStr), In, Out] ref string ErrString);
    }

    [ComVisible(false)]
    public delegate void __cTCPServer_DataArrivalEventHandler([In] int hSocket, [In] int BytesTotal, [In] bool FirstBufferAfterOverflow);

    [ComVisible(false)]
    public delegate void __cTCPServer_TCPAcceptedEventHandler([In] int hSocket);

    [ComVisible(false)]
    public delegate void __cTCPServer_TCPDisConnectEventHandler([In] int hSocket);

    /// <summary>
    /// The timer set has a single parameterless member at DispId 1, so the callback itself carries
    /// no data.
    /// </summary>
    [Guid("D31ACABD-2E5F-49B8-BE9C-BDFFB47297F7"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cTimer
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void Timer();
    }

    [ComVisible(false)]
    public delegate void __cTimer_TimerEventHandler();

    /// <summary>
    /// Unlike the TCP sets, these callbacks carry no socket handle. NullDatagram takes no
    /// arguments, while NewDatagram reports a byte total and the overflow flag.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDispatchable | TypeLibTypeFlags.FNonExtensible), Guid("BD7C9885-6E02-42D9-9ABC-7EA506B3C919"), ComImport, InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    public interface __cUDP
    {
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(1)]
        void NullDatagram();
        [MethodImpl(MethodImplOptions.PreserveSig | MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(2)]
        void NewDatagram([In] int BytesTotal, [In] bool FirstBufferAfterOverflow);
    }

    [ComVisible(false)]
    public delegate void __cUDP_NewDatagramEventHandler([In] int BytesTotal, [In] bool FirstBufferAfterOverflow);

    [ComVisible(false)]
    public delegate void __cUDP_NullDatagramEventHandler();

    /// <summary>
    /// From here the interfaces are dual: they carry FDual and no InterfaceType attribute, so the
    /// default InterfaceIsDual applies. The runtime binds these through the vtable, so member order
    /// must match the type library's slot order; reordering or inserting members sends calls to the
    /// wrong slot.
    /// </summary>
    [TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), Guid("8ECA3E50-F402-4381-A5B2-8FC5FB352537"), ComImport]
    public interface _cAttribute
    {
        /// <summary>
        /// The cAttribute result is marshalled as a COM interface pointer, so the caller gets a
        /// runtime-callable wrapper around the object the call returns.
        /// </summary>
        [DispId(0x60030009), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Interface)]
        cAttribute Clone();
    }

    [Guid("F7691D96-3AB0-4E55-A0E3-48A84880DF32"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport]
    public interface _cAttributes
    {
        /// <summary>
        /// DispId -4 is DISPID_NEWENUM, the standard enumeration slot, and TypeLibFunc 0x240
        /// combines FHidden (0x40) and FUiDefault (0x200). The result comes back as a VARIANT, and
        /// because EnumIndex is an in/out int, the caller's variable may change after the call.
        /// </summary>
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short) 0x240)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Enumerator([Optional, In, Out] ref int EnumIndex);
    }

    [Guid("8B21E57A-A718-4A4F-9619-72BCF8E36A7D"), ComImport, TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cCodePageMapping
    {
        [DispId(0x60030000), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        MSCodePages MapXMLEncodingString([MarshalAs(UnmanagedType.BStr), In] string Encoding);
    }

    /// <summary>
    /// Keys and items travel as VARIANTs passed by reference, and the callee may write back into
    /// each ref argument. Pass variables whose values you can afford to see change.
    /// </summary>
    [ComImport, Guid("DA1D7766-F710-44C7-9E7E-3DFB452F68D8"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable)]
    public interface _cCollection
    {
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000a)]
        int Count();
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x6003000b)]
        int SortKeysCount();
        /// <summary>
        /// The three accessors sharing DispId 0 (DISPID_VALUE) form the default property: get_
        /// reads, let_ assigns a value (propput) and set_ assigns an object reference (propputref).
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0), SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_Item([MarshalAs(UnmanagedType.Struct), In, Out] ref object Key);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0), SpecialName]
        void let_Item([MarshalAs(UnmanagedType.Struct), In, Out] ref object Key, [MarshalAs(UnmanagedType.Struct), In, Out] ref object p1);
        [DispId(0), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_Item([MarshalAs(UnmanagedType.Struct), In, Out] ref object Key, [MarshalAs(UnmanagedType.Struct), In, Out] ref object p1);
        /// <summary>
        /// This repeats the get/let/set triple under DispId 0x68030006 but takes an int position
        /// instead of a VARIANT key.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030006)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ItemByIndex([In] int IdxZeroBased);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030006), SpecialName]
        void let_ItemByIndex([In] int IdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [SpecialName, DispId(0x68030006), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_ItemByIndex([In] int IdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        /// <summary>
        /// Optional lets a late-bound caller omit Key, Before and After. From C#, each ref
        /// parameter still needs a variable, and Type.Missing is the usual value for an argument
        /// left out.
        /// </summary>
        [DispId(0x6003000d), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Add([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Item, [In, Out, MarshalAs(UnmanagedType.Struct), Optional] ref object Key, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)] ref object Before, [Optional, In, Out, MarshalAs(UnmanagedType.Struct)] ref object After);
        [DispId(0x6003000e), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveAll();
        [DispId(0x6003000f), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void Remove([MarshalAs(UnmanagedType.Struct), In, Out] ref object Key);
        /// <summary>
        /// IndexByKey returns a plain int, unlike the item getters, which return VARIANTs.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030004)]
        int get_IndexByKey([MarshalAs(UnmanagedType.Struct), In, Out] ref object Key);
        [DispId(0x60030011), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void RemoveByIndex([In] int IdxZeroBased);
        /// <summary>
        /// This enumerator also sits at DISPID_NEWENUM but is only hidden (0x40); when EnumIndex is
        /// omitted, it defaults to -1.
        /// </summary>
        [DispId(-4), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), TypeLibFunc((short) 0x40)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object Enumerator([Optional, In, Out, DefaultParameterValue(-1)] ref int EnumIndex);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x60030015)]
        bool Exists([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030003)]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_ItemBySortKeyIndex([In] int IdxZeroBased);
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030003)]
        void let_ItemBySortKeyIndex([In] int IdxZeroBased, [Out, In, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [DispId(0x68030003), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        void set_ItemBySortKeyIndex([In] int IdxZeroBased, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object p1);
        [DispId(0x68030002), MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        object get_KeyBySortKeyIndex([In] int IdxZeroBased);
        /// <summary>
        /// The flag has Optional and no DefaultParameterValue, so a C# caller that omits it passes
        /// false.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), SpecialName, DispId(0x68030001)]
        int get_SortKeyIndexByKey([In, Out, MarshalAs(UnmanagedType.Struct)] ref object Key, [In, Optional] bool Force_EvenIfNonExistent);
        /// <summary>
        /// Content is read as a System.Array (a SAFEARRAY on the COM side) and written through
        /// set_Content under the same DispId; the setter takes the array by reference.
        /// </summary>
        [SpecialName, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(0x68030000)]
        Array get_Content();
        [DispId(0x68030000), SpecialName, MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void set_Content([In, Out] ref Array p0);
    }

    /// <summary>
    /// Because _cColumns derives from IEnumerable, a columns object can be used directly in
    /// foreach.
    /// </summary>
    [Guid("A1E35DD9-8CC8-4B68-BF3A-D034E23008E2"), TypeLibType(TypeLibTypeFlags.FHidden | TypeLibTypeFlags.FDual | TypeLibTypeFlags.FNonExtensible | TypeLibTypeFlags.FDispatchable), ComImport]
    public interface _cColumns : IEnumerable
    {
        /// <summary>
        /// The new modifier hides IEnumerable.GetEnumerator with this DISPID_NEWENUM member.
        /// EnumeratorToEnumVariantMarshaler wraps the returned COM enumerator as a managed
        /// IEnumerator, so each foreach step pulls the next VARIANT from the COM side.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime), DispId(-4), TypeLibFunc((short) 0x40)]
        [return: MarshalAs(UnmanagedType.CustomMarshaler, MarshalType="System.Runtime.InteropServices.CustomMarshalers.EnumeratorToEnumVariantMarshaler, CustomMarshalers, Version=2.0.0.0, Culture=neutral, PublicKeyToken=b03f5f7f11d50a3a")]
        new IEnumerator GetEnumerator();
    }
}
