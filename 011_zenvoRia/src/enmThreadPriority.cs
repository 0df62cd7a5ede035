/*
 * Thread priority levels that carry the Win32 THREAD_PRIORITY_* values. Members are listed by
 * name, so in ascending order they run IDLE -15, LOWEST -2, BELOW_NORMAL -1, NORMAL 0,
 * ABOVE_NORMAL 1, HIGHEST 2, TIME_CRITICAL 15.
 */
namespace zenvoRia
{
    using System;
    using System.Runtime.InteropServices;

    [Guid("FCCECFE2-3BEB-455E-AB2D-352B1351078E")]
    public enum enmThreadPriority
    {
        THREAD_PRIORITY_ABOVE_NORMAL = 1,
        THREAD_PRIORITY_BELOW_NORMAL = -1,
        THREAD_PRIORITY_HIGHEST = 2,
        THREAD_PRIORITY_IDLE = -15,
        THREAD_PRIORITY_LOWEST = -2,
        THREAD_PRIORITY_NORMAL = 0,
        THREAD_PRIORITY_TIME_CRITICAL = 15
    }
}
