/*
 * Declares the .NET side of a COM type library. A sink class receives TCP client events and hands
 * each one to a delegate. Coclass wrappers have callback methods with no managed body, so the
 * runtime's COM dispatch carries out each call. The enums have fixed numeric values, and COM
 * callers exchange those numbers rather than the names, so the values must stay as declared. The
 * sink's four delegate fields start null and are public, so they are filled in from outside; any
 * event that arrives while its field is still null is dropped without an error.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.CompilerServices;
    using System.Runtime.InteropServices;

    /// <summary>
    /// With ClassInterfaceType.None, COM clients see this object only through the interfaces it
    /// implements, here __cTCPClient. FHidden keeps it out of type library browsers.
    /// </summary>
    [ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FHidden)]
    public sealed class __cTCPClient_SinkHelper : __cTCPClient
    {
        /// <summary>
        /// Each of the four delegate fields is public and holds one handler target. Assigning a
        /// field replaces whatever handler was there before.
        /// </summary>
        public __cTCPClient_DataArrivalEventHandler m_DataArrivalDelegate;
        /// <summary>
        /// Starts at 0 in the constructor, and no method in this class reads or changes it
        /// afterwards.
        /// </summary>
        public int m_dwCookie;
        public __cTCPClient_SockErrorEventHandler m_SockErrorDelegate;
        public __cTCPClient_TCPConnectEventHandler m_TCPConnectDelegate;
        public __cTCPClient_TCPDisConnectEventHandler m_TCPDisConnectDelegate;

        /// <summary>
        /// Internal, so only code in this assembly can create the sink. Every field starts empty,
        /// so no event reaches managed code until some code assigns a delegate.
        /// </summary>
        internal __cTCPClient_SinkHelper()
        {
            this.m_dwCookie = 0;
            this.m_TCPConnectDelegate = null;
            this.m_TCPDisConnectDelegate = null;
            this.m_DataArrivalDelegate = null;
            this.m_SockErrorDelegate = null;
        }

        /// <summary>
        /// Passes the byte count, IP value and broadcast flag straight through, unchanged. The sink
        /// itself never sees or buffers the data; it only reports how much arrived.
        /// </summary>
        public void DataArrival(int BytesTotal, int IP, bool IsBroadCast)
        {
            if (this.m_DataArrivalDelegate != null)
            {
                this.m_DataArrivalDelegate(BytesTotal, IP, IsBroadCast);
            }
        }

        /// <summary>
        /// ErrString is passed by reference all the way through, so a handler that assigns a new
        /// string changes the text that the caller of SockError sees once the call returns.
        /// </summary>
        public void SockError(int SocketID, ref string ErrString)
        {
            if (this.m_SockErrorDelegate != null)
            {
                this.m_SockErrorDelegate(SocketID, ref ErrString);
            }
        }

        /// <summary>
        /// Connect and disconnect both carry only AccID. A handler must keep its own record if it
        /// needs to pair a connect with its later disconnect.
        /// </summary>
        public void TCPConnect(int AccID)
        {
            if (this.m_TCPConnectDelegate != null)
            {
                this.m_TCPConnectDelegate(AccID);
            }
        }

        public void TCPDisConnect(int AccID)
        {
            if (this.m_TCPDisConnectDelegate != null)
            {
                this.m_TCPDisConnectDelegate(AccID);
            }
        }
    }

    /// <summary>
    /// The values 1 to 5 are the Win32 region-combining modes. They are not numbered in declaration
    /// order, so code must rely on the numbers and not on member positions.
    /// </summary>
    [Guid("3B00058A-711C-4B5C-8C62-E6B66D2031C3")]
    public enum ClipPath
    {
        RGN_AND = 1,
        RGN_COPY = 5,
        RGN_DIFF = 4,
        RGN_OR = 2,
        RGN_XOR = 3
    }

    /// <summary>
    /// Each nonzero member is a single bit, so the members combine with a bitwise OR. For example,
    /// cmpIgnoreCase | cmpIgnoreWidth gives 0x20001. cmpNone, at 0, means no option is set.
    /// </summary>
    [Guid("25C28923-66E8-4CF1-A961-A1634B7AE700")]
    public enum CmpFlags
    {
        cmpIgnoreCase = 1,
        cmpIgnoreKanaType = 0x10000,
        cmpIgnoreNonSpace = 2,
        cmpIgnoreSymbols = 4,
        cmpIgnoreWidth = 0x20000,
        cmpNone = 0,
        cmpOrdinal = 0x40000000,
        cmpStringSort = 0x1000
    }

    /// <summary>
    /// These are distinct codes, not bit flags, so OR-ing them gives a misleading result:
    /// OnConflict_ABORT | OnConflict_IGNORE is 1 | 2 = 3, which reads back as OnConflict_FAIL. A
    /// value of 0 means the table's own conflict setting applies.
    /// </summary>
    [Guid("C8E5ADDD-EE29-418A-9799-16E613CD3BF0")]
    public enum ConflictAlgorithms
    {
        OnConflict_ABORT = 1,
        OnConflict_FAIL = 3,
        OnConflict_IGNORE = 2,
        OnConflict_REPLACE = 5,
        OnConflict_ROLLBACK = 4,
        OnConflict_UseTableDefault = 0
    }

    /// <summary>
    /// DBOpenFromFile is 0, so default(DBConnectionOpenMode), or any field that was never set,
    /// means opening from a file rather than creating a database.
    /// </summary>
    [Guid("0E8BF27D-F204-49B8-B39D-BAADC526E0DF")]
    public enum DBConnectionOpenMode
    {
        DBCreateInMemory = 1,
        DBCreateNewFileDB = 2,
        DBOpenFromFile = 0
    }

    /// <summary>
    /// sWriter is 0 and is therefore what an unset DocType field holds.
    /// </summary>
    [Guid("7ACE79E5-213B-45A8-A479-9CCF1F8B761F")]
    public enum DocType
    {
        sCalc = 1,
        sDraw = 3,
        sImpress = 2,
        sMath = 4,
        sWriter = 0
    }

    /// <summary>
    /// OPTIMAL is 0 and is therefore the default. The other four values run from 1 to 4 without
    /// gaps.
    /// </summary>
    [Guid("EFF6B14C-F744-45D8-AE1C-62D8C7259C50")]
    public enum DocZoomType
    {
        BY_VALUE = 3,
        ENTIRE_PAGE = 2,
        OPTIMAL = 0,
        PAGE_WIDTH = 1,
        PAGE_WIDTH_EXACT = 4
    }

    /// <summary>
    /// The values 1 to 5 follow SQLite's numbering of its five fundamental datatypes. The values 6
    /// to 9 lie outside that range, so they can never be confused with a raw SQLite type code.
    /// </summary>
    [Guid("C81F2569-8534-4414-852D-5AC52E3B5408")]
    public enum FieldType
    {
        VB_Boolean_AutoConverted = 7,
        VB_DATE_AutoConverted = 6,
        VB_ShortDate_AutoConverted = 8,
        VB_Time_AutoConverted = 9,
        SQLite_BLOB = 4,
        SQLite_DOUBLE = 2,
        SQLite_INTEGER = 1,
        SQLite_NULL = 5,
        SQLite_TEXT = 3
    }

    /// <summary>
    /// ComImport together with InternalCall externs means these methods have no managed body. The
    /// runtime sends each call to the COM class identified by the Guid, and FCanCreate marks that
    /// class as creatable.
    /// </summary>
    [ComImport, ClassInterface(ClassInterfaceType.None), Guid("764083DC-728A-414E-8258-6B1833295C76"), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class IAggregateFunctionClass : _IAggregateFunction, IAggregateFunction
    {
        /// <summary>
        /// Unlike CallbackStep, this method takes no ParamCount. Because UDF is passed by reference
        /// as an interface, the callee may hand back a different object in its place.
        /// </summary>
        [MethodImpl(MethodImplOptions.InternalCall), DispId(0x60030002)]
        public virtual extern void CallbackFinal([In] int ZeroBasedNameIndex, [In, Out, MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);
        /// <summary>
        /// ZeroBasedNameIndex counts from 0, and ParamCount gives how many arguments this step
        /// carries.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void CallbackStep([In] int ZeroBasedNameIndex, [In] int ParamCount, [In, Out, MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);
    }

    [Guid("ADB932BA-9E8F-4E5A-99AE-DC4D87DE7EF9"), ComImport, ClassInterface(ClassInterfaceType.None), TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class ICollationClass : _ICollation, ICollation
    {
        /// <summary>
        /// Both strings are marshalled as in/out BSTRs, so any change the callee makes to S1 or S2
        /// is copied back to the managed caller. The int return carries the outcome of the
        /// comparison.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern int CallbackCollate([In] int ZeroBasedNameIndex, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S1, [In, Out, MarshalAs(UnmanagedType.BStr)] ref string S2);
    }

    [Guid("E106F139-880E-48D6-8AEA-96106E0B991B"), ClassInterface(ClassInterfaceType.None), ComImport, TypeLibType(TypeLibTypeFlags.FCanCreate)]
    public class IFunctionClass : _IFunction, IFunction
    {
        /// <summary>
        /// Takes the same index, count and by-reference UDF arguments as CallbackStep, but is the
        /// single callback this wrapper exposes.
        /// </summary>
        [DispId(0x60030001), MethodImpl(MethodImplOptions.InternalCall)]
        public virtual extern void Callback([In] int ZeroBasedNameIndex, [In] int ParamCount, [In, Out, MarshalAs(UnmanagedType.Interface)] ref cUDFMethods UDF);
    }

    /// <summary>
    /// The keys run from 0 to 6 with no gaps or repeats, so each one can serve as an index into a
    /// seven-slot table.
    /// </summary>
    [Guid("FAAF6577-4B79-4A80-8734-709444938133")]
    public enum IniKeys
    {
        Ini_AllowedGroup = 4,
        Ini_ForceAuthentication = 3,
        Ini_Port = 1,
        Ini_RPCDllsFolder = 6,
        Ini_RPCServerAdminPassWordSHA1 = 5,
        Ini_ServerIP = 0,
        Ini_ThreadPoolSize = 2
    }

    /// <summary>
    /// LOCALE_USER_DEFAULT (0x400) and LOCALE_SYSTEM_DEFAULT (0x800) are the Windows
    /// pseudo-locales. LOCALE_NEUTRAL, at 0, is the value an unset field holds.
    /// </summary>
    [Guid("A1E17911-9FAE-4952-98B7-E9862A164762")]
    public enum LCIDs
    {
        LOCALE_INVARIANT = 0x7f,
        LOCALE_NEUTRAL = 0,
        LOCALE_SYSTEM_DEFAULT = 0x800,
        LOCALE_USER_DEFAULT = 0x400
    }

    /// <summary>
    /// Each value is a Windows LANGID. The low 10 bits hold the primary language and the upper bits
    /// hold the sublanguage. English_United_Kingdom, 0x809, splits into 0x809 &amp; 0x3FF = 0x09
    /// (English) and 0x809 &gt;&gt; 10 = 2, while English_United_States, 0x409, has the same
    /// primary language with sublanguage 1.
    /// </summary>
    [Guid("E631AD74-A6F7-4E5D-9C22-F3CEC174EA6D")]
    public enum LangIDs
    {
        Afrikaans_South_Africa = 0x436,
        Albanian_Albania = 0x41c,
        Amharic_Ethiopia = 0x45e,
        /// <summary>
        /// Arabic_Algeria, 0x1401, splits into primary 0x01 and sublanguage 0x1401 &gt;&gt; 10 = 5,
        /// so every Arabic member shares a low byte of 01 and differs only in its upper bits.
        /// </summary>
        Arabic_Algeria = 0x1401,
        Arabic_Bahrain = 0x3c01,
        Arabic_Egypt = 0xc01,
        Arabic_Iraq = 0x801,
        Arabic_Jordan = 0x2c01,
        Arabic_Kuwait = 0x3401,
        Arabic_Lebanon = 0x3001,
        Arabic_Libya = 0x1001,
        Arabic_Morocco = 0x1801,
        Arabic_Oman = 0x2001,
        Arabic_Qatar = 0x4001,
        Arabic_Saudi_Arabia = 0x401,
        Arabic_Syria = 0x2801,
        Arabic_Tunisia = 0x1c01,
        Arabic_UAE = 0x3801,
        Arabic_Yemen = 0x2401,
        Armenian_Armenia = 0x42b,
        Assamese = 0x44d,
        Azeri_Cyrillic = 0x82c,
        Azeri_Latin = 0x42c,
        Basque = 0x42d,
        Belarusian = 0x423,
        Bengali_Bangladesh = 0x845,
        Bengali_India = 0x445,
        Bosnian_Bosnia_Herzegovina = 0x141a,
        Bulgarian = 0x402,
        Burmese = 0x455,
        Catalan = 0x403,
        Cherokee_United_States = 0x45c,
        Chinese_Hong_Kong_SAR = 0xc04,
        Chinese_Macao_SAR = 0x1404,
        Chinese_Peoples_Republic_of_China = 0x804,
        Chinese_Singapore = 0x1004,
        Chinese_Taiwan = 0x404,
        Croatian = 0x41a,
        Croatian_Bosnia_Herzegovina = 0x101a,
        Czech = 0x405,
        Danish = 0x406,
        Divehi = 0x465,
        Dutch_Belgium = 0x813,
        Dutch_Netherlands = 0x413,
        Edo = 0x466,
        English_Australia = 0xc09,
        English_Belize = 0x2809,
        English_Canada = 0x1009,
        English_Caribbean = 0x2409,
        English_Hong_Kong_SAR = 0x3c09,
        English_India = 0x4009,
        English_Indonesia = 0x3809,
        English_Ireland = 0x1809,
        English_Jamaica = 0x2009,
        English_Malaysia = 0x4409,
        English_New_Zealand = 0x1409,
        English_Philippines = 0x3409,
        English_Singapore = 0x4809,
        English_South_Africa = 0x1c09,
        English_Trinidad = 0x2c09,
        English_United_Kingdom = 0x809,
        English_United_States = 0x409,
        English_Zimbabwe = 0x3009,
        Estonian = 0x425,
        Faroese = 0x438,
        Farsi = 0x429,
        Filipino = 0x464,
        Finnish = 0x40b,
        French_Belgium = 0x80c,
        French_Cameroon = 0x2c0c,
        French_Canada = 0xc0c,
        French_Cote_d = 0x300c,
        French_Democratic_Rep_of_Congo = 0x240c,
        French_France = 0x40c,
        French_Haiti = 0x3c0c,
        French_Luxembourg = 0x140c,
        French_Mali = 0x340c,
        French_Monaco = 0x180c,
        French_Morocco = 0x380c,
        French_North_Africa = 0xe40c,
        French_Reunion = 0x200c,
        French_Senegal = 0x280c,
        French_Switzerland = 0x100c,
        French_West_Indies = 0x1c0c,
        Frisian_Netherlands = 0x462,
        Fulfulde_Nigeria = 0x467,
        FYRO_Macedonian = 0x42f,
        Gaelic_Ireland = 0x83c,
        Gaelic_Scotland = 0x43c,
        Galician = 0x456,
        Georgian = 0x437,
        German_Austria = 0xc07,
        German_Germany = 0x407,
        German_Liechtenstein = 0x1407,
        German_Luxembourg = 0x1007,
        German_Switzerland = 0x807,
        Greek = 0x408,
        Guarani_Paraguay = 0x474,
        Gujarati = 0x447,
        Hausa_Nigeria = 0x468,
        Hawaiian_United_States = 0x475,
        Hebrew = 0x40d,
        Hindi = 0x439,
        /// <summary>
        /// 0x4FF has 0xFF as its primary language and 1 as its sublanguage, which sets it apart
        /// from the country-based entries around it.
        /// </summary>
        HID_Human_Interface_Device = 0x4ff,
        Hungarian = 0x40e,
        Ibibio_Nigeria = 0x469,
        Icelandic = 0x40f,
        Igbo_Nigeria = 0x470,
        Indonesian = 0x421,
        Inuktitut = 0x45d,
        Italian_Italy = 0x410,
        Italian_Switzerland = 0x810,
        Japanese = 0x411,
        Kannada = 0x44b,
        Kanuri_Nigeria = 0x471,
        Kashmiri = 0x860,
        Kashmiri_Arabic = 0x460,
        Kazakh = 0x43f,
        Khmer = 0x453,
        Konkani = 0x457,
        Korean = 0x412,
        Kyrgyz_Cyrillic = 0x440,
        Lao = 0x454,
        Latin = 0x476,
        Latvian = 0x426,
        Lithuanian = 0x427,
        Malay_Brunei_Darussalam = 0x83e,
        Malay_Malaysia = 0x43e,
        Malayalam = 0x44c,
        Maltese = 0x43a,
        Manipuri = 0x458,
        Maori_New_Zealand = 0x481,
        Marathi = 0x44e,
        Mongolian_Cyrillic = 0x450,
        Mongolian_Mongolian = 0x850,
        Nepali = 0x461,
        Nepali_India = 0x861,
        Norwegian_Bokm錶 = 0x414,
        Norwegian_Nynorsk = 0x814,
        Oriya = 0x448,
        Oromo = 0x472,
        Papiamentu = 0x479,
        Pashto = 0x463,
        Polish = 0x415,
        Portuguese_Brazil = 0x416,
        Portuguese_Portugal = 0x816,
        Punjabi = 0x446,
        Punjabi_Pakistan = 0x846,
        Quecha_Bolivia = 0x46b,
        Quecha_Ecuador = 0x86b,
        Quecha_Peru = 0xc6b,
        Rhaeto_Romanic = 0x417,
        Romanian = 0x418,
        Romanian_Moldava = 0x818,
        Russian = 0x419,
        Russian_Moldava = 0x819,
        Sami_Lappish = 0x43b,
        Sanskrit = 0x44f,
        Sepedi = 0x46c,
        Serbian_Cyrillic = 0xc1a,
        Serbian_Latin = 0x81a,
        Sindhi_India = 0x459,
        Sindhi_Pakistan = 0x859,
        Sinhalese_Sri_Lanka = 0x45b,
        Slovak = 0x41b,
        Slovenian = 0x424,
        Somali = 0x477,
        Sorbian = 0x42e,
        Spanish_Argentina = 0x2c0a,
        Spanish_Bolivia = 0x400a,
        Spanish_Chile = 0x340a,
        Spanish_Colombia = 0x240a,
        Spanish_Costa_Rica = 0x140a,
        Spanish_Dominican_Republic = 0x1c0a,
        Spanish_Ecuador = 0x300a,
        Spanish_El_Salvador = 0x440a,
        Spanish_Guatemala = 0x100a,
        Spanish_Honduras = 0x480a,
        Spanish_Latin_America = 0xe40a,
        Spanish_Mexico = 0x80a,
        Spanish_Nicaragua = 0x4c0a,
        Spanish_Panama = 0x180a,
        Spanish_Paraguay = 0x3c0a,
        Spanish_Peru = 0x280a,
        Spanish_Puerto_Rico = 0x500a,
        /// <summary>
        /// The two Spanish_Spain members share primary language 0x0A and differ only in
        /// sublanguage: 0xC0A &gt;&gt; 10 = 3 for modern sort and 0x40A &gt;&gt; 10 = 1 for
        /// traditional sort.
        /// </summary>
        Spanish_Spain_Modern_Sort = 0xc0a,
        Spanish_Spain_Traditional_Sort = 0x40a,
        Spanish_United_States = 0x540a,
        Spanish_Uruguay = 0x380a,
        Spanish_Venezuela = 0x200a,
        Sutu = 0x430,
        Swahili = 0x441,
        Swedish = 0x41d,
        Swedish_Finland = 0x81d,
        Syriac = 0x45a,
        Tajik = 0x428,
        Tamazight_Arabic = 0x45f,
        Tamazight_Latin = 0x85f,
        Tamil = 0x449,
        Tatar = 0x444,
        Telugu = 0x44a,
        Thai = 0x41e,
        Tibetan_Bhutan = 0x851,
        Tibetan_Peoples_Republic_of_China = 0x451,
        Tigrigna_Eritrea = 0x873,
        Tigrigna_Ethiopia = 0x473,
        Tsonga = 0x431,
        Tswana = 0x432,
        Turkish = 0x41f,
        Turkmen = 0x442,
        Uighur_China = 0x480,
        Ukrainian = 0x422,
        Urdu = 0x420,
        Urdu_India = 0x820,
        Uzbek_Cyrillic = 0x843,
        Uzbek_Latin = 0x443,
        Venda = 0x433,
        Vietnamese = 0x42a,
        Welsh = 0x452,
        Xhosa = 0x434,
        Yi = 0x478,
        Yiddish = 0x43d,
        Yoruba = 0x46a,
        Zulu = 0x435
    }
}
