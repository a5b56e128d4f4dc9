/*
 * Time units with default numbering: Seconds 0, Minutes 1, Hours 2.
 */
namespace Torlelio.Seldatix.Controller
{
    public enum TimeUnit
    {
        Seconds,
        Minutes,
        Hours
    }
}
