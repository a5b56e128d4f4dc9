using System;

namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Bits may combine, so test them with a mask rather than equality; values match the
    /// controller's sensor state word.
    /// </summary>
    [Flags]
    public enum InputStateFlags
    {
        S_enabled = 0x0001,		/* this sensor is enabled */
        S_alarmed = 0x0002,		/* this sensor is alarmed */
        S_arelay =  0x0010,		/* Alarm relay is on */
        S_manual =  0x0080		/* Manually DISABLED from the keyboard. */
    }
}
