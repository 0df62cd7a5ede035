/*
 * Declares the enums, structs and creatable class through which managed code and a COM component
 * exchange data. The enums travel as integer codes and the structs as fixed-layout records, with
 * strings as BSTRs and the cell value as a VARIANT. Calls on the class go to the COM object, and
 * its events arrive through a source interface. Both sides read enum values by number and struct
 * fields by position, so any reordering or insertion changes what the other side receives.
 */
using System;
using System.Runtime.CompilerServices;
using System.Runtime.InteropServices;

namespace ESClientOpt11
{
    /// <summary>
    /// The Guid attributes give each type a fixed identity in the COM type library, independent of
    /// its managed name.
    /// </summary>
    [Guid("46CDA3C4-73C3-4EBC-BE17-3666C9DA6B0B")]
    public enum CESEnum_MenuType
    {
        General = 0x00000000,
        popup = 0x00000001
    }

    [Guid("D37FE864-22FC-4D21-A609-141952FA9241")]
    public enum CESEnum_MenuPara
    {
        /// <summary>
        /// Members are numbered implicitly from 0 in declaration order: sesId is 0, login 1, and
        /// fill_RelatedDocs 58. Inserting or moving a member shifts every later code that COM
        /// callers pass.
        /// </summary>
        sesId,
        login,
        logout,
        setting,
        ChgPwd,
        setting_fill,
        setting_agent,
        setting_autoTask,
        Help,
        about,
        TmpNew,
        TmpOpenPop,
        TmpOpen,
        std,
        Qry,
        smsQry,
        tmpNotice,
        bulletin,
        esadmin,
        TmpProp,
        TmpAuth,
        fld,
        fld_single,
        fld_multi,
        Table,
        rule,
        smsFill,
        workflow,
        workflow_remove,
        prtProp,
        TmpSave,
        TmpSaveAs,
        tmpClose,
        myWork,
        CaseNew,
        fillSelect,
        CaseSave,
        CaseSaveAs,
        caseClose,
        ApplyRule,
        Log,
        fill_insRow,
        fill_delRow,
        fill_insColumn,
        fill_delColumn,
        fill_link,
        fill_Picture,
        fill_Date,
        fill_popup,
        fill_prevPage,
        fill_nextPage,
        fill_tempSave,
        fill_UntreadWI,
        fill_print,
        NFSUI,
        fill_Merge,
        fill_UnMerge,
        fill_LinkSaveAs,
        fill_RelatedDocs
    }

    [Guid("832E6B58-F26A-414D-A630-891D273C664D")]
    public enum CESEnum_TopMenu
    {
        /// <summary>
        /// Also implicitly numbered: CommandBar is 0 and Reports is 4.
        /// </summary>
        CommandBar,
        main,
        design,
        tmp,
        Reports
    }

    /// <summary>
    /// Pack = 4 caps field alignment at four bytes, so pointer-sized fields such as the BSTR are
    /// not padded to eight on 64-bit.
    /// </summary>
    [StructLayout(LayoutKind.Sequential, Pack = 4), Guid("6F2041F8-9AF4-456D-BD53-63DDF16C5E90")]
    public struct CESxlType_cell
    {
        public int r;
        public int c;
        /// <summary>
        /// UnmanagedType.Struct on an object field marshals it as a VARIANT, so v2 can hold any
        /// VARIANT-compatible value.
        /// </summary>
        [MarshalAs(UnmanagedType.Struct)]
        public object v2;
        [MarshalAs(UnmanagedType.BStr)]
        public string formula;
        public short hasArray;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 4), Guid("DEABAAD5-3E3C-4960-BFE0-FA58D5971379")]
    public struct CESxlType_AppAttr
    {
        [MarshalAs(UnmanagedType.BStr)]
        public string statusBar;
        public short editInCell;
        public int enterDirection;
        public int sec_level;
        public int sec_trust;
        public short assigned;
        public short displayFormulaBar;
    }

    [StructLayout(LayoutKind.Sequential, Pack = 4), Guid("771BD4C5-0131-487F-A0FF-0DC7044BF4DE")]
    public struct CESxlType_MenuItem
    {
        public CESEnum_TopMenu topMenu;
        [MarshalAs(UnmanagedType.BStr)]
        public string caption;
        public short beginGroup;
        [MarshalAs(UnmanagedType.BStr)]
        public string tag;
        public CESEnum_MenuPara parameter;
        /// <summary>
        /// Typed with the same enum as parameter, so an item names another item by that item's
        /// command code.
        /// </summary>
        public CESEnum_MenuPara father;
        public short faceId;
        [MarshalAs(UnmanagedType.BStr)]
        public string icon;
        public CESEnum_MenuType type;
        public short visible_b;
        public short visible_t;
        public short visible_c;
        public short visible_beforeLogin;
        public short popup_t;
        public short popup_c;
        public short agentEnable;
        public short inToobar_t;
        public short inToolbar_c;
        public short entOnly;
    }

    /// <summary>
    /// ComImport and the Guid make the runtime create this object through COM. The
    /// ComSourceInterfaces string is a null-delimited list ended by a double null, naming
    /// __CMyEvent as the event source exposed through __CMyEvent_Event.
    /// </summary>
    [ComImport, ComSourceInterfaces("ESClientOpt11.__CMyEvent\0\0"), ClassInterface(ClassInterfaceType.None), Guid("36FAECE3-2C77-4774-9CBD-A108B1DBD2AB"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class CMyEventClass : _CMyEvent, CMyEvent, __CMyEvent_Event
    {
	    // Methods
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809344)]
        public virtual extern void SaySomething([In, MarshalAs(UnmanagedType.BStr)] string SomethingToSay);
        /// <summary>
        /// The extern InternalCall methods have no managed body, and each call is forwarded to the
        /// COM object. Late-bound callers invoke them through these consecutive DispIds, so the
        /// numbers must stay as declared.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809345)]
        public virtual extern void SheetSelectionChanged([In, MarshalAs(UnmanagedType.BStr)] string SelectionAddress);
        /// <summary>
        /// EvtArg is optional for COM callers; a C# caller still passes an argument, such as
        /// Type.Missing, to omit it.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809346)]
        public virtual extern void RaiseGeneral([In, MarshalAs(UnmanagedType.Struct)] object EvtSrc, [In, MarshalAs(UnmanagedType.Struct)] object EvtType, [In, Optional, MarshalAs(UnmanagedType.Struct)] object EvtArg);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809347)]
        public virtual extern void RaiseOpenCellSelector([In, MarshalAs(UnmanagedType.BStr)] string addr);
        /// <summary>
        /// The ref result is In/Out, so the COM side can change the flag the caller reads after the
        /// call returns.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809348)]
        public virtual extern void AfterCaseSave_([In, MarshalAs(UnmanagedType.BStr)] string rcId, [In, Out] ref bool result, [In, MarshalAs(UnmanagedType.IDispatch)] object caller);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809349)]
        public virtual extern void BookClosed([In, MarshalAs(UnmanagedType.IDispatch)] object caller);
        [MethodImpl(MethodImplOptions.InternalCall), DispId(1610809350)]
        public virtual extern void BookOpenFailed([In, MarshalAs(UnmanagedType.IDispatch)] object caller);
    }
}
