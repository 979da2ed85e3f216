/*
 * Declares an empty public class whose only member is a constructor that does nothing.
 */
using System.Web;

namespace Chat.ChatCls
{
    public class AlarmDriver
    {
        public AlarmDriver()
        {
        }
    }
}
