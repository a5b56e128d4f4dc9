using System;

namespace Torlelio.Seldatix.Controller
{
    /// <summary>
    /// Bit values mirror the controller's output control word, and 0x0020 is not used here, so
    /// values are not contiguous.
    /// </summary>
    [Flags]
    public enum RelayOutputControlStateFlags
    {
        /* output c_flags */
        C_on = 0x0001,		/* controlling the relay--turn this off to lockout
				   the relay from auto or event control */
        C_ilocked = 0x0002,		/* input event locked out */
        C_tlocked = 0x0004,		/* time event locked out */
        C_vary = 0x0008,		/* under variable vs. fixed control */
        C_feed = 0x0010,		/* under feed verification control */
        C_rlocked = 0x0040		/* remote event locked out */
    }
}
