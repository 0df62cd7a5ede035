// Stands in for the OLE automation type library (stdole) that the interop parts name in
// signatures: declarations only, for compiling them.
namespace stdole
{
    public interface StdPicture { }
}
