/*
 * Declares managed bindings for a COM fingerprint-driver component: a creatable class and its
 * interface, which bind a device, read an image, template or feature, and report the last error,
 * plus helpers for the component's event interface. Every driver method has no managed body, so
 * each call goes straight to the COM object. The event provider only stores the object it is given
 * until Init looks up the matching connection point.
 */
namespace CoESFpDriverLib {
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;
    
    
    /// <summary>
    /// FHidden keeps this sink out of type-library browsers, and ClassInterfaceType.None means COM
    /// sees only the event interface it implements.
    /// </summary>
    [global::System.Runtime.InteropServices.TypeLibTypeAttribute(global::System.Runtime.InteropServices.TypeLibTypeFlags.FHidden)]
    [global::System.Runtime.InteropServices.ClassInterfaceAttribute(global::System.Runtime.InteropServices.ClassInterfaceType.None)]
    public sealed class _IESFpDriverEvents_SinkHelper : _IESFpDriverEvents {
        
        /// <summary>
        /// The constructor sets this to zero; IConnectionPoint.Advise hands out such a cookie, and
        /// Unadvise needs that cookie back to detach a sink.
        /// </summary>
        public int m_dwCookie;
        
        internal _IESFpDriverEvents_SinkHelper() {
            this.m_dwCookie = 0;
        }
    }
    
    internal sealed partial class _IESFpDriverEvents_EventProvider : _IESFpDriverEvents_Event, System.IDisposable {
        
        /// <summary>
        /// Set by the constructor's cast, which throws InvalidCastException if the object is not a
        /// connection point container.
        /// </summary>
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer m_ConnectionPointContainer;
        
        /// <summary>
        /// Created by Init, not by the constructor, so it stays null until Init has run.
        /// </summary>
        private global::System.Collections.ArrayList m_aEventSinkHelpers;
        
        private global::System.Runtime.InteropServices.ComTypes.IConnectionPoint m_ConnectionPoint;
        
        /// <summary>
        /// Must run before m_ConnectionPoint or m_aEventSinkHelpers are read, because the
        /// constructor does not set either field.
        /// </summary>
        private void Init() {
            global::System.Runtime.InteropServices.ComTypes.IConnectionPoint pCP = null;
            // The Guid(byte[]) overload requires exactly 16 bytes and identifies the event
            // interface whose connection point is looked up.
            global::System.Guid tmp = new System.Guid(new byte[] {
                        117,
                        108,
                        29,
                        170,
                        103,
                        157,
                        53,
                        79,
                        191,
                        159,
                        192,
                        149,
                        81,
                        62,
                        217,
                        176});
            // The interop signature returns void, so a failing HRESULT surfaces as an exception
            // rather than a null pCP.
            this.m_ConnectionPointContainer.FindConnectionPoint(ref tmp, out pCP);
            this.m_ConnectionPoint = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPoint)(pCP));
            this.m_aEventSinkHelpers = new System.Collections.ArrayList();
        }
        
        public _IESFpDriverEvents_EventProvider(object container) {
            this.m_ConnectionPointContainer = ((global::System.Runtime.InteropServices.ComTypes.IConnectionPointContainer)(container));
        }
        
        /// <summary>
        /// Releases nothing itself; it only tells the garbage collector to skip finalizing this
        /// object.
        /// </summary>
        public void Dispose() {
            // Suppresses the finalizer so it does not run.
            System.GC.SuppressFinalize(this);
        }
    }
    
    /// <summary>
    /// With ComImport, new creates the COM object registered under this CLSID, and
    /// ComSourceInterfaces names the event interface, ending the name list with a double null.
    /// </summary>
    [ComImport()]
    [Guid("45BC5CBC-30D5-491F-810C-673C691A95AC")]
    [ClassInterface((short)0)]
    [ComSourceInterfaces("CoESFpDriverLib._IESFpDriverEvents\0\0")]
    [TypeLibType(2)]
    public class ESFpDriverClass : IESFpDriver, ESFpDriver, _IESFpDriverEvents_Event {
        
        /// <summary>
        /// Optional lets callers omit deviceInfo, which is passed as a VARIANT.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int BindDevice([In, Optional, MarshalAs(UnmanagedType.Struct)] object deviceInfo);
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CancelBind();
        
        /// <summary>
        /// The image comes back as a SAFEARRAY that interop turns into a managed System.Array.
        /// </summary>
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ReadFpImage(out System.Array data);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern void CancelReadFpImage();
        
        /// <summary>
        /// Both read methods return their data as a BSTR in an out string.
        /// </summary>
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ReadFpTemplate([MarshalAs(UnmanagedType.BStr)] out string data);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        public virtual extern int ReadFpFeature([MarshalAs(UnmanagedType.BStr)] out string data);
        
        /// <summary>
        /// Returns the driver's error text as a BSTR converted to a managed string.
        /// </summary>
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string GetLastError();
    }
    
    /// <summary>
    /// 4288 combines the TypeLibTypeFlags values FDual, FNonExtensible and FDispatchable, so the
    /// interface works through both vtable and IDispatch calls.
    /// </summary>
    [ComImport()]
    [Guid("A8C50AD8-2333-46BE-B5CF-31E3ECFCFA53")]
    [TypeLibType(4288)]
    public interface IESFpDriver {
        
        /// <summary>
        /// These DispIds match the class members one to one, so late-bound calls reach the same
        /// methods.
        /// </summary>
        [DispId(1)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int BindDevice([In, Optional, MarshalAs(UnmanagedType.Struct)] object deviceInfo);
        
        [DispId(2)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CancelBind();
        
        [DispId(3)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReadFpImage(out System.Array data);
        
        [DispId(4)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        void CancelReadFpImage();
        
        [DispId(5)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReadFpTemplate([MarshalAs(UnmanagedType.BStr)] out string data);
        
        [DispId(6)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        int ReadFpFeature([MarshalAs(UnmanagedType.BStr)] out string data);
        
        [DispId(7)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType=MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.BStr)]
        string GetLastError();
    }
}
