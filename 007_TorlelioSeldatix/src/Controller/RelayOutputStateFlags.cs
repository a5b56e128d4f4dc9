using System;

namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Each bit is independent, so an output can be enabled and alarmed at once; values follow the
    /// controller's output state word.
    /// </summary>
    [Flags]
    public enum RelayOutputStateFlags
    {
        S_enabled = 0x0001,	/* this output is enabled what ever the control says */
        S_alarmed = 0x0002,	/* an input controlling this output is alarmed */
        S_events = 0x0004,	/* this output has some on events programmed */
        S_dialout = 0x0008,	/* this output is the dial out alarm */
        S_arelay = 0x0010,	/* the dial out has been activated - now what */
        S_off = 0x0020,		/* the output has been turned off - now what */
        S_cal = 0x0040,		/* the relay has been turned off because of cal */
    }
}
