namespace ESCBase11
{
    using System.Runtime.InteropServices;
    using Scripting;

    // CMClass's default interface; its id is not in the part, and its members are CMClass's.
    public interface _CM
    {
    }

    // The coclass interface callers name for CMClass.
    public interface CM : _CM, __CM_Event
    {
    }


    // The event source interface, in the shapes of __CM_SinkHelper's sink methods.
    [ComImport]
    [Guid("6F363094-9463-4288-BA84-7E56058A2FE9")]
    [InterfaceType(ComInterfaceType.InterfaceIsIDispatch)]
    [TypeLibType(4112)]
    public interface __CM
    {
        void NewCase(string a);
        void OpenCase(string a, bool b);
        void dealWi(string a, string b);
        void openWi(string a, string b);
        void OpenTmp();
        void NewTmp();
        void ResaveCase(string a, ref bool b);
        void PopNFSUI();
        void OpenDefaultTmp();
        void ExportExl(string a, Dictionary b);
        void PrintRep(ref string a, ref string b);
        void SaveAsRep(ref string a, ref string b, ref int c);
        void ReturnFromPopDate(object a);
        void ReturnFromTree(object a);
        void ReturnFromList(ref object a);
        void ImportData(string a, ref Dictionary b);
        void connClosed();
        void ReadXlsData(string a, ref object b);
        void popTmpProp(string a, string b, short c);
    }

}

// Types of the server libraries' type libraries that only these interop signatures name; the site's
// stand-ins of those libraries do not use them, and their members are not known.
namespace ESCommon
{
    public interface _IRecordset
    {
    }

    public enum Enum_ExpDataType
    {
    }

    public enum CESEnum_IMesop
    {
    }
}

namespace ESCore11
{
    public enum Enum_esExpUseFor
    {
    }
}
