/*
 * Exposes a creatable COM class through managed externs: every method is InternalCall, so the
 * runtime forwards each call to the registered object named by the Guid. Paired get_ and set_
 * methods marked SpecialName and sharing one DispId are the accessors of a single COM property, so
 * the ID must match within each pair. DefaultMember names Fields as the member that late-bound
 * callers reach when they use the object without a member name. Events come through the source
 * interface named in ComSourceInterfaces.
 */
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace zenvoRia {
    [Guid("351A3F14-5448-40A6-8E25-1F55A2CF989D")]
    [ClassInterface(ClassInterfaceType.None)]
    [ComSourceInterfaces("zenvoRia.__cRecordset\0\0")]
    [DefaultMember("Fields")]
    [TypeLibType(TypeLibTypeFlags.FCanCreate)]
    [ComImport]
    public class cRecordsetClass : _cRecordset, cRecordset, __cRecordset_Event {
        /// <summary>
        /// UniqueID64 travels as a VARIANT in both directions, and the optional ReturnFracSeconds
        /// is also by reference, so the callee may write into either of the caller's variables.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001000F)]
        public virtual extern DateTime UniqueID64ToVBDate([In][Out][MarshalAs(UnmanagedType.Struct)] ref object UniqueID64, [In][Out][Optional] ref double ReturnFracSeconds);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010010)]
        public virtual extern void AddNew();

        [DispId(0x60010011)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Delete();

        [DispId(0x60010012)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void UpdateBatch();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001001A)]
        public virtual extern void MoveFirst();

        [DispId(0x6001001B)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MoveLast();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001001C)]
        public virtual extern void MoveNext();

        [DispId(0x6001001D)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void MovePrevious();

        [DispId(0x6001001E)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void SortRefresh();

        /// <summary>
        /// The four Find methods share one signature: Criterion is marshaled by reference in both
        /// directions, and DistinctNullValues is true when omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010022)]
        public virtual extern bool FindFirst([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In][Optional][DefaultParameterValue(true)] bool DistinctNullValues);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010023)]
        public virtual extern bool FindNext([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In][Optional][DefaultParameterValue(true)] bool DistinctNullValues);

        [DispId(0x60010024)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool FindPrevious([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In][Optional][DefaultParameterValue(true)] bool DistinctNullValues);

        [DispId(0x60010025)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern bool FindLast([In][Out][MarshalAs(UnmanagedType.BStr)] ref string Criterion, [In][Optional][DefaultParameterValue(true)] bool DistinctNullValues);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030004)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.BStr)]
        public virtual extern string get_SQL();

        /// <summary>
        /// The new value is passed by reference with In and Out marshaling, and the shared DispId
        /// 0x68030004 ties this setter and get_SQL into one property.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [DispId(0x68030004)]
        public virtual extern void set_SQL([In][Out][MarshalAs(UnmanagedType.BStr)] ref string p0);

        /// <summary>
        /// An indexed property: each read or write addresses one cell by row and column index, and
        /// the cell value travels as a VARIANT.
        /// </summary>
        [DispId(0x68030003)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Struct)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern object get_ValueMatrix([In] int RowIdxZeroBased, [In] int ColIdxZeroBased);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030003)]
        [SpecialName]
        public virtual extern void set_ValueMatrix([In] int RowIdxZeroBased, [In] int ColIdxZeroBased, [In][Out][MarshalAs(UnmanagedType.Struct)] ref object p2);

        /// <summary>
        /// ActiveConnection is an interface-typed property; its setter passes the cConnection
        /// reference by reference in both directions.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [SpecialName]
        [return: MarshalAs(UnmanagedType.Interface)]
        [DispId(0x68030002)]
        public virtual extern cConnection get_ActiveConnection();

        [SpecialName]
        [DispId(0x68030002)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_ActiveConnection([In][Out][MarshalAs(UnmanagedType.Interface)] ref cConnection p0);

        /// <summary>
        /// All three parameters are optional, and ReadOnly is false when omitted. SQL and Cnn are
        /// by reference, and Cnn is marshaled as a VARIANT, so it can hold any value a VARIANT can.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010028)]
        public virtual extern void OpenRecordset([In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string SQL, [In][Out][Optional][MarshalAs(UnmanagedType.Struct)] ref object Cnn, [In][Optional] bool ReadOnly);

        /// <summary>
        /// When omitted, RowCount is -1 and StartIdxZeroBased is 0. The result is a plain
        /// System.Array whose rank and bounds are set on the COM side, so read them with
        /// GetLowerBound and GetUpperBound rather than assuming them.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010029)]
        public virtual extern Array GetRows([In][Optional][DefaultParameterValue(-1)] int RowCount, [In][Optional] int StartIdxZeroBased, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string FieldListCommaSeparated, [In][Optional] bool TransPosed);

        /// <summary>
        /// Adds HeaderAtIdxMinus1 to the GetRows parameters; like TransPosed, it is false when
        /// omitted.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001002A)]
        public virtual extern Array GetRowsWithHeaders([In][Optional][DefaultParameterValue(-1)] int RowCount, [In][Optional] int StartIdxZeroBased, [In][Out][Optional][MarshalAs(UnmanagedType.BStr)] ref string FieldListCommaSeparated, [In][Optional] bool TransPosed, [In][Optional] bool HeaderAtIdxMinus1);

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x6001002B)]
        public virtual extern void ReQuery();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x60010032)]
        public virtual extern void ResetChanges([In] ResetEnum WhichChanges = ResetEnum.ResetAll);

        /// <summary>
        /// Both this method and GetADORsFromContent return an IDispatch reference unwrapped as
        /// object, so reaching its members needs late binding, such as dynamic or reflection, or a
        /// cast to a known interface.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x60010033)]
        public virtual extern object DataSource();

        [MethodImpl(MethodImplOptions.InternalCall)]
        [return: MarshalAs(UnmanagedType.IDispatch)]
        [DispId(0x60010034)]
        public virtual extern object GetADORsFromContent();

        /// <summary>
        /// get_Content and set_Content share DispId 0x68030000 and form one array-valued property;
        /// the setter receives the array by reference.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall)]
        [DispId(0x68030000)]
        [SpecialName]
        public virtual extern Array get_Content();

        [SpecialName]
        [DispId(0x68030000)]
        [MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void set_Content([In][Out] ref Array p0);
    }
}
