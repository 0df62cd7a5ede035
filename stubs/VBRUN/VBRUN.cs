// Stands in for the Visual Basic 6 runtime type library (VBRUN) whose enums the interop parts
// name in signatures: declarations only, for compiling them.
namespace VBRUN
{
    public enum AlignmentConstants { }

    public enum RasterOpConstants
    {
        vbSrcCopy = 13369376
    }
}
