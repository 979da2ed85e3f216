/*
 * Declares the handler signature for receive events that carry RecvMsgEventArgs.
 */
using System.Data.SqlClient;
using ZaltaTro;
using _mireMexSMS;

namespace _mireMexSMS
{
    public delegate void ReceiveMessageHandle(object sender, RecvMsgEventArgs e);
 
}
