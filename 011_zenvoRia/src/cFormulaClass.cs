/*
 * Wraps a creatable COM object with three extern methods. Evaluate passes an expression BSTR and
 * an optional FirstError BSTR, both by reference, and returns a VARIANT. SetVar passes a name and
 * a value, and ClearVars takes no arguments. All three go to the same COM instance.
 */
using System;
using System.Runtime.InteropServices;
using System.Runtime.CompilerServices;

namespace zenvoRia
{
    [Guid("151EC3F7-99E8-4C4C-B8AA-B24BF8380277")]
    [ClassInterface(ClassInterfaceType.None)]
    [TypeLibType((short)2)]
    [ComImport]
    public class cFormulaClass : _cFormula, cFormula
    {
        // Methods
        [DispId(1610809344)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [return: MarshalAs(UnmanagedType.Struct)]
        public virtual extern object Evaluate([In, Out, MarshalAs(UnmanagedType.BStr)] ref string Expr, [In, Out, Optional, MarshalAs(UnmanagedType.BStr)] ref string FirstError);
        /// <summary>
        /// VName goes as a BSTR and VValue as a VARIANT, both by reference in both directions, so
        /// the COM side can write back into either variable.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        [DispId(1610809345)]
        public virtual extern void SetVar([In, Out, MarshalAs(UnmanagedType.BStr)] ref string VName, [In, Out, MarshalAs(UnmanagedType.Struct)] ref object VValue);
        [DispId(1610809346)]
        [MethodImpl(MethodImplOptions.InternalCall, MethodCodeType = MethodCodeType.Runtime)]
        public virtual extern void ClearVars();
    }
}
