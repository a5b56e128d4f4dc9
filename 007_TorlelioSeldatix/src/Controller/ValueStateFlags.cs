using System;

namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Only one bit is defined, so check it with HasFlag or a mask, because other bits of the word
    /// may be set.
    /// </summary>
    [Flags]
    public enum ValueStateFlags
    {
        /*
	* value related state flags.
	*/
        V_closed = 0x0020		/* the value is closed */
    }
}
