/*
 * Wraps a COM object with a single extern method, ReScanSchemaInfo. It takes no arguments and has
 * no managed body, so everything it does happens on the COM side.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [ClassInterface(ClassInterfaceType.None)]
    [Guid("332A79F2-08DC-47B5-B22D-37AE1A19F469")]
    [ComImport]
    public class cDataBaseClass : _cDataBase, cDataBase
    {
        // Methods
        [DispId(1610809349)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ReScanSchemaInfo();
    }
}
