namespace CoESFpDriverLib {
    using System.Runtime.InteropServices;
    
    
    // The driver's event source interface; its members are not known, so it declares none.
    [ComImport()]
    [Guid("AA1D6C75-9D67-4F35-BF9F-C095513ED9B0")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(4096)]
    public interface _IESFpDriverEvents {
    }
    
    // Events are subscribed through the provider's add_ and remove_ methods, so this declares none.
    [ComEventInterface(typeof(_IESFpDriverEvents), typeof(_IESFpDriverEvents_EventProvider))]
    [ComVisible(false)]
    [TypeLibType(16)]
    public interface _IESFpDriverEvents_Event {
    }
    
    [ComImport()]
    [Guid("A8C50AD8-2333-46BE-B5CF-31E3ECFCFA53")]
    [CoClass(typeof(ESFpDriverClass))]
    public interface ESFpDriver : IESFpDriver, _IESFpDriverEvents_Event {
    }
}
