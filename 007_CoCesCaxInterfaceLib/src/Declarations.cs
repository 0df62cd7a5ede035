namespace CoCesCaxInterfaceLib {
    using System.Runtime.InteropServices;
    
    
    // The CAx entry's event source interface; its members are not known, so it declares none.
    [ComImport()]
    [Guid("856F21F3-8755-493F-8990-7D774A8F737F")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(4096)]
    public interface _ICesCaxEntryEvents {
    }
    
    // Events are subscribed through the provider's add_ and remove_ methods, so this declares none.
    [ComEventInterface(typeof(_ICesCaxEntryEvents), typeof(_ICesCaxEntryEvents_EventProvider))]
    [ComVisible(false)]
    [TypeLibType(16)]
    public interface _ICesCaxEntryEvents_Event {
    }
    
    // The events' arguments are not known, so the handlers take none.
    [ComVisible(false)]
    public delegate void _ICesCaxEntryEvents_ClickMenuEventHandler();
    
    [ComVisible(false)]
    public delegate void _ICesCaxEntryEvents_FileNewEventHandler();
    
    [ComVisible(false)]
    public delegate void _ICesCaxEntryEvents_FileOpenEventHandler();
    
    [ComVisible(false)]
    public delegate void _ICesCaxEntryEvents_AppQuitEventHandler();
    
    [TypeLibType(TypeLibTypeFlags.FHidden)]
    [ClassInterface(ClassInterfaceType.None)]
    public sealed class _ICesCaxEntryEvents_SinkHelper : _ICesCaxEntryEvents {
        
        public _ICesCaxEntryEvents_ClickMenuEventHandler m_ClickMenuDelegate;
        
        public _ICesCaxEntryEvents_FileNewEventHandler m_FileNewDelegate;
        
        public _ICesCaxEntryEvents_FileOpenEventHandler m_FileOpenDelegate;
        
        public _ICesCaxEntryEvents_AppQuitEventHandler m_AppQuitDelegate;
        
        public int m_dwCookie;
        
        internal _ICesCaxEntryEvents_SinkHelper() {
            this.m_dwCookie = 0;
        }
    }
}
