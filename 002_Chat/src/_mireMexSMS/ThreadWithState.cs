/*
 * Turns a device status code, or a free-text status, into a time-stamped message. It publishes the
 * message and the code to SMS's static statusInfo and ICode, and returns the code.
 */
using System;
using System.Windows.Forms;
using System.IO.Ports;

namespace _mireMexSMS
{
    public class ThreadWithState
    {
        private int ErrCode;
        private string newLine;
        private string StatusInfo;

        public ThreadWithState(int errCode)
        {
            ErrCode = errCode;
            // The stamp is taken at construction, not when ThreadProc runs, and starts with a
            // colon; code 0 yields OK followed by :time.
            newLine = ":" + System.DateTime.Now.ToString(AppConst.DateFormatLong);
        }
        public ThreadWithState(string strStatus)
        {
            newLine = ":" + System.DateTime.Now.ToString(AppConst.DateFormatLong);
            StatusInfo = strStatus + newLine;
            // -1 marks a text status, so ThreadProc publishes StatusInfo as given. The int
            // constructor leaves StatusInfo null, so passing -1 there publishes null.
            ErrCode = -1;
        }
        public int ThreadProc()
        {
            
            switch (ErrCode)
            {
                case -1:
                    SMS.statusInfo = StatusInfo;
                    break;
                case 0:
                    SMS.statusInfo = "OK" + newLine;
                    break;
                case 1:
                    SMS.statusInfo = "设备参数设置无效" + newLine;
                    break;
                case 2:
                    SMS.statusInfo = "端口已打开" + newLine;
                    break;
                case 3:
                    SMS.statusInfo = "无法打开指定端口。请确认设备已正确连接并打开了电源。如果已经连接，请检查端口设置是否正确。" + newLine;
                    break;
                case 4:
                    SMS.statusInfo = "端口访问被拒绝" + newLine;
                    break;
                case 5:
                    SMS.statusInfo = "与设备连接失败" + newLine;
                    break;
                case 6:
                    SMS.statusInfo = "未知的错误" + newLine;
                    break;
                case 7:
                    SMS.statusInfo = "写入超时，设备没有响应。请检查设备的运行状态。" + newLine;
                    break;
                case 8:
                    SMS.statusInfo = "端口未打开" + newLine;
                    break;
            }
            // Codes outside -1 to 8 leave statusInfo untouched but still update ICode.
            SMS.ICode = ErrCode;
            return ErrCode;
        }

    }
}
