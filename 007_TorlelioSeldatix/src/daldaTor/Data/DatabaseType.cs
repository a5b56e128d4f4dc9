/*
 * Database kinds with explicit values starting at one, so zero matches no member.
 */
using System.Windows.Forms;

namespace daldaTor.Data
{
    public enum DatabaseType
    {
        MSAccess = 1,
        MSSQL = 2,
    }

}
