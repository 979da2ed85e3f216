/*
 * Declares an internal interface whose only member is a parameterless Execute.
 */
using Microsoft.Win32;
using System.Data.SqlClient;

namespace _mireMexSMS
{
    interface ISchedulerTask
    {
        void Execute();
    }
}
