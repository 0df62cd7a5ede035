// Stands in for the ADO type library (ADODB) that the interop parts name in signatures:
// declarations only, for compiling them.
namespace ADODB
{
    public interface Connection { }

    public interface Recordset { }
}
