/*
 * Enumerates five integer codes, 0 through 4, under a fixed Guid for COM interop.
 */
namespace ESCBase11
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("95BFDA09-3631-4DB6-B6AA-3BC8AF8D0785")]
    public enum CESEnum_DefaultWin
    {
        none = 0,
        myWork = 1,
        repFill = 2,
        OpenTmp = 3,
        newRep = 4
    }
}
