/*
 * Carries an action name as event data; the constructor sets it, and ActionName can read or
 * replace it later.
 */
using System;

namespace Chat.ChatCls
{
    /// <summary>
    /// AlarmEventArgs 的摘要说明
    /// </summary>
    public class AlarmEventArgs : EventArgs
    {
        private string _actionName;
        public string ActionName
        {
            get { return _actionName; }
            set { _actionName = value; }
        }
        public AlarmEventArgs(string actionname)
        {
            _actionName = actionname;
        }
    }
}
