using System.Web;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Threading;

namespace _mireMexSMS
{
    /// <summary>
    /// SchedulerAgent 类的描述
    /// 短信调度类
    /// </summary>
    public class SchedulerAgent
    {
        /// <summary>
        /// 消息接受线程
        /// </summary>
        private static ThreadStart recvStart=null;
        /// <summary>
        /// 消息发送线程
        /// </summary>
        private static ThreadStart sendStart = null;
        /// <summary>
        /// 消息接受线程
        /// </summary>
        private static Thread recvT = null;
        /// <summary>
        /// 消息自动发送线程
        /// </summary>
        private static Thread sendT = null;
        /// <summary>
        /// 短信对象
        /// </summary>
        private static SMS sms = null;

        /// <summary>
        /// 在用户登录后启动
        /// </summary>
        public static void startTask()
        {
          
            try
            {
                // SMS.switchSMS is set to false on every path that fails: bad arguments, a failed
                // connect, or any exception.
                sms = SMS.Instance;
                if (SMS.IsValidArg)
                {
                    if (!SMS.Opened)
                    {
                        // Only a status of -1 is treated as a successful connect. Any other value
                        // disables SMS.
                        int status = sms.StartConnect();
                        if (status == -1)
                        {
                            //构建线程
                            StartScheduler();
                        }
                        else
                        {
                            SMS.switchSMS = false;
                        }
                    }
                    else
                    {
                        // When the connection is already open, only a thread that no longer runs
                        // is started again.
                        StartScheduler();//构建线程
                    }
                }
                else
                {
                    SMS.switchSMS = false;
                }

              
            }
            catch
            {
                SMS.switchSMS = false;
                return;
            }


        }

        /// <summary>
        /// 消息接受线程
        /// </summary>
        private static void RecvThread()
        {
            sms.startLoopRecv();

        }

        /// <summary>
        /// 消息发送线程
        /// </summary>
        private static void SendThread()
        {
            sms.startLoopSend();	
		}

        /// <summary>
        /// 在用户退出后调用
        /// </summary>
        public static void stopTask()
        {
           
            // Each thread is aborted only if it was ever created. sms is closed without a null
            // check, so calling this before startTask has run throws.
            if (recvT != null)
            {

                recvT.Abort();
                // The aborted loop's finally still sends to the modem (AT+CMGD): the port is closed after it.
                recvT.Join();
            }
            if (sendT != null)
            {
                sendT.Abort();
            }
            sms.Close();
            
        }
        /// <summary>
        /// 启动调度器
        /// </summary>
        private static void StartScheduler()
        {
            //功能1：启动消息接收和处理线程
            recvStart = new ThreadStart(RecvThread);
            if (recvT == null || !recvT.IsAlive)
            {
                recvT = new Thread(recvStart);
                // Background threads do not keep the process alive when it shuts down.
                recvT.IsBackground = true;
                recvT.Start();
            }
            //功能2：启动消息发送定时任务
            sendStart = new ThreadStart(SendThread);
            if (sendT == null || !sendT.IsAlive)
            {
                sendT = new Thread(sendStart);
                sendT.IsBackground = true;
                sendT.Start();
            }
            
        }
    }
}
