// Stands in for the Excel type library (Microsoft.Office.Interop.Excel) that the interop parts
// name in signatures: declarations only, for compiling them.
namespace Microsoft.Office.Interop.Excel
{
    public interface Range { }
}
