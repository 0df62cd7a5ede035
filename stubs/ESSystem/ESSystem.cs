// Stands in for the ESSystem type library (the file store's folder object) that the interop
// parts name in signatures: declarations only, for compiling them.
namespace ESSystem
{
    public interface NFSFolder { }
}
