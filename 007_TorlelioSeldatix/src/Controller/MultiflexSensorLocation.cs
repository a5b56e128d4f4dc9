/*
 * Sensor locations A to N, numbered by default from A = 0 to N = 13.
 */
#region Using Directives


#endregion

namespace Torlelio.Seldatix.Controller
{
    public enum MultiflexSensorLocation
    {
        A,
        B,
        C, 
        D,
        E,
        F,
        G,
        H,
        I,
        J,
        K,
        L,
        M,
        N
    }
}
