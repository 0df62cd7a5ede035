/*
 * Enumerates three choices numbered 1 to 3, so the default value 0 matches no member.
 */
namespace ESCBase11
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("DE5642D6-DB86-4477-A927-F38B598CCCB7")]
    public enum CESEnum_SaveChoice
    {
        eChoiceSave = 1,
        eChoiceCancel = 2,
        eChoiceClose = 3
    }
}
