/*
 * Drives a GSM modem on a serial port with AT commands to send and receive text messages in PDU
 * mode, handing the results to database and mail helpers. A single lazily created instance reads
 * the port, baud rate, retry timing and service-centre number from configuration, and StartConnect
 * then opens the port, turns on new-message notices, checks the modem and selects PDU mode.
 * Incoming messages arrive in one of two ways: as +CMTI notices passed through GetDataReceive,
 * OnReceive and RecvHandle, or through the polling loop DoLoopRecv over ListUnReadSMS. Both paths
 * parse a T#, R# or P# prefix with SetSmsField and store the message. Sending goes through
 * SendSMS, which is called from DoSend, SendSMSThreadProc and the P# reply path. The static
 * comLock serializes modem conversations, and the shared result field buffers each reply between a
 * write and the polling reads that follow it.
 */
using System;
using System.Collections;
using System.Data;
using System.Data.SqlClient;
using System.IO;
using System.IO.Ports;
using System.Text.RegularExpressions;
using System.Threading;
using System.Web;
using static ZaltaTro.ClTo_C;
using static ZaltaTro.ClTo_P;
using static ZaltaTro.ClTo_S;

namespace _mireMexSMS
{
	public partial class SMS : IDisposable
	{
		/// <summary>
		/// Pause in milliseconds between queued sends in SendSMSThreadProc.
		/// </summary>
		private const int InstantInterval = 3000;
		/// <summary>
		/// Pause in milliseconds before DoLoopRecv polls again after finding no unread message.
		/// </summary>
		private const int LoopInterval = 20000;

		/// <summary>
		/// Static, so the one modem port is shared by every caller of the singleton.
		/// </summary>
		private static SerialPort _serialPort;
		private string p_COMPort;
		private int iBaudrate;
		private string sCenterNumber;
		/// <summary>
		/// Milliseconds; used both as the port's read and write timeout and as the sleep between
		/// polling reads of each AT reply.
		/// </summary>
		private int p_RetryTimeOut;
		/// <summary>
		/// Number of polling reads per reply. ExeATCommand, ExeATCommand2, ExeATCommand3 and
		/// ExeSendATCommand loop with &lt;= and so poll one more time than the other reply loops,
		/// which use &lt;.
		/// </summary>
		private int p_RetryCount;
		private bool IsListen;
		/// <summary>
		/// Set by Open and Close and checked by the listen, send and receive entry points; being
		/// static, it is shared by all instances.
		/// </summary>
		public static bool Opened;
		public static bool IsValidArg;
		public static bool switchSMS;
		public static int ICode;
		private bool isSucc;
		private string newLine;
		private Cls_SMSreceive clsSMSrcv;
		private Cls_SMSsendOK clsSMSsta;
		private Cls_SMSsendGet clsSMSlist;
		private Cls_PromptInfo clsPrompt;
		private SqlConnection _dbcon;
		private static SqlConnection sDbcon;
		private int Init_Uid;
		private string Init_Psw;
		private int uid;
		private string psw;
		/// <summary>
		/// Holds SendSMSOk at index 0 and SendSMSError at index 1, as the constructor sets them up.
		/// </summary>
		private AutoResetEvent[] SendSMSResult;
		private AutoResetEvent SendSMSError;
		private AutoResetEvent SendSMSOk;
		private AutoResetEvent SendSMSState;
		/// <summary>
		/// Queue of SMSInfo items that SendSMSThreadProc drains while holding a lock on the queue
		/// itself.
		/// </summary>
		private Queue SMSQueue;
		private DataTable _dtSms;
		private int _smsCount;
		private SMSInfo _smsinfo;
		private ThreadWithState tws;
		private bool _stopped;
		/// <summary>
		/// Volatile so that a thread reading it outside the lock in Instance sees the fully
		/// constructed object.
		/// </summary>
		private static volatile SMS instance;

		private PDUCoding pduEncode = new PDUCoding();
		private PDUDeCoding pduDecode = new PDUDeCoding();
		/// <summary>
		/// Scratch buffer shared by the reply loops; each loop appends ReadExisting output to it
		/// between polls.
		/// </summary>
		private string result = string.Empty;
		private object stop_Lock = new object();

		private static string _statusInfo = string.Empty;
		/// <summary>
		/// Static lock that serializes whole modem conversations (connect, send, list). Monitor
		/// locks are reentrant, so SendSMS can take it again while SendSMSThreadProc already holds
		/// it on the same thread.
		/// </summary>
		private static object comLock = new object();
		private static object syncRoot = new object();

		/// <summary>
		/// Status codes written to SMSInfo.Status for SendType 1 queue items before SetSMSStatus is
		/// called.
		/// </summary>
		private enum SMSStatus : int
		{
			SMSOriginal = 0,
			SMSFailure = 7,
			SMSSuccess = 9,
		}

		/// <summary>
		/// startInstantRecv attaches RecvHandle to this event, and GetDataReceive raises it once
		/// per +CMTI notice.
		/// </summary>
		public event ReceiveMessageHandle ReceiveMessageEvent;

		public SqlConnection Dbcon
		{
			get { return _dbcon; }
			set { _dbcon = value; }
		}

		public int UID
		{
			get { return uid; }
			set { uid = value; }
		}

		public string PSW
		{
			get { return psw; }
			set { psw = value; }
		}

		public DataTable DtSms
		{
			get { return _dtSms; }
			// A null assignment is ignored, so the table keeps its previous value.
			set
			{
				if (value != null)
				{
					_dtSms = value;
				}
			}
		}

		public int SMSCount
		{
			get { return _smsCount; }
			set { _smsCount = value; }
		}

		public SMSInfo SmsInfo
		{
			get { return _smsinfo; }
			set { _smsinfo = value; }
		}

		public static string statusInfo
		{
			get { return _statusInfo; }
			set { _statusInfo = value; }
		}

		/// <summary>
		/// Guarded by stop_Lock so that reads and writes from different threads see a consistent
		/// value.
		/// </summary>
		private bool Stopped
		{
			get
			{
				lock (stop_Lock)
				{
					return _stopped;
				}
			}
			set
			{
				lock (stop_Lock)
				{
					_stopped = value;
				}
			}
		}

		public bool IsListened
		{
			get { return IsListen; }
		}

		public string ComPort
		{
			get { return _serialPort.PortName; }
		}

		/// <summary>
		/// Double-checked locking: the outer test skips the lock once the instance exists, and the
		/// inner test stops two threads that both saw null from each building an instance.
		/// </summary>
		public static SMS Instance
		{
			get
			{
				if (instance == null)
				{
					lock (syncRoot)
					{
						if (instance == null)
						{
							instance = new SMS();
						}
					}
				}
				return instance;
			}
		}

		/// <summary>
		/// Reads settings and creates the events and the port object, but does not open the port;
		/// StartConnect does that. Any failure lands in the catch, which clears IsValidArg;
		/// examples are a non-numeric BaudRate or a RetryTimeOut above 32767, which short.Parse
		/// rejects.
		/// </summary>
		private SMS()
		{
			try
			{
				p_COMPort = SMSUtil.gCfgInfo("PortNum");
				iBaudrate = int.Parse(SMSUtil.gCfgInfo("BaudRate"));
				sCenterNumber = SMSUtil.gCfgInfo("CenterNumber");
				p_RetryTimeOut = short.Parse(SMSUtil.gCfgInfo("RetryTimeOut"));
				p_RetryCount = short.Parse(SMSUtil.gCfgInfo("RetryCount"));
				sDbcon = Conect_DB();
				SetUidPsw("anyone");
				Opened = false;
				isSucc = false;
				IsListen = false;
				SendSMSResult = new AutoResetEvent[2];
				SMSQueue = new Queue();
				SendSMSOk = new AutoResetEvent(false);
				SendSMSError = new AutoResetEvent(false);
				SendSMSResult[0] = SendSMSOk;
				SendSMSResult[1] = SendSMSError;
				SendSMSState = new AutoResetEvent(false);
				IsValidArg = true;
				// The comparison ignores case, so "On" or "ON" also enables the setting;
				// DoLoopRecv keeps looping only while it is true.
				switchSMS = SMSUtil.gCfgInfo("SMSswitch").ToLower() == "on";
				InitCOM();
			}
			catch (Exception)
			{
				tws = new ThreadWithState(1);
				IsValidArg = false;
				tws.ThreadProc();
			}
		}

		/// <summary>
		/// Uses 8 data bits, no parity and one stop bit, with RTS/CTS flow control, and raises DTR
		/// and RTS. Timeouts are in milliseconds like the polling sleeps: a RetryTimeOut of 500
		/// lets a Write block for at most 500 ms.
		/// </summary>
		private void InitCOM()
		{
			_serialPort = new SerialPort(p_COMPort, iBaudrate, Parity.None, 8, StopBits.One);
			_serialPort.RtsEnable = true;
			_serialPort.Handshake = Handshake.RequestToSend;
			_serialPort.DtrEnable = true;
			_serialPort.ReadBufferSize = 1024;
			_serialPort.WriteBufferSize = 1024;
			_serialPort.ReadTimeout = p_RetryTimeOut;
			_serialPort.WriteTimeout = p_RetryTimeOut;
		}

		public void Dispose()
		{
			Close();
		}

		/// <summary>
		/// Needs the port already open. It enables +CMTI notices and hooks the DataReceived handler
		/// only while IsListen is still false, so repeated calls attach it once.
		/// </summary>
		private void ListenRecvStart()
		{
			if (!IsListen && Opened)
			{
				IsListen = true;
				SetReceive();
				_serialPort.DataReceived += new SerialDataReceivedEventHandler(GetDataReceive);
			}
		}

		private void ListenRecvStop()
		{
			if (IsListen)
			{
				IsListen = false;
				Close();
			}
		}

		private bool SetReceive()
		{
			// AT+CNMI with mt=1 asks the modem to store each new message and send an unsolicited
			// +CMTI line carrying its storage index, which GetDataReceive parses.
			string response = ExeATCommand("AT+CNMI=1,1,0,0,1\r");
			if (response.IndexOf("OK") != -1)
			{
				return true;
			}
			return false;
		}

		/// <summary>
		/// Returns whether the port is open afterwards. Each exception type stores a different code
		/// in tws, which StartConnect passes on through ThreadProc.
		/// </summary>
		private bool Open()
		{
			try
			{
				if (!_serialPort.IsOpen)
				{
					_serialPort.Open();
				}
				Opened = _serialPort.IsOpen;
				return Opened;
			}
			catch (ArgumentException)
			{
				tws = new ThreadWithState(1);
				Opened = false;
				return Opened;
			}
			catch (InvalidOperationException)
			{
				tws = new ThreadWithState(2);
				Opened = false;
				return Opened;
			}
			catch (IOException)
			{
				tws = new ThreadWithState(3);
				Opened = false;
				return Opened;
			}
			catch (UnauthorizedAccessException)
			{
				tws = new ThreadWithState(4);
				Opened = false;
				return Opened;
			}
			catch (Exception)
			{
				tws = new ThreadWithState(6);
				Opened = false;
				return Opened;
			}
		}

		/// <summary>
		/// Discards pending bytes in both directions before closing, so a later Open starts with
		/// empty buffers. Opened is cleared even when the port was not open.
		/// </summary>
		public void Close()
		{
			if (Opened)
			{
				_serialPort.DiscardOutBuffer();
				_serialPort.DiscardInBuffer();
				_serialPort.Close();
			}
			Opened = false;
		}

		/// <summary>
		/// Holds comLock for the whole setup, so GetDataReceive, which only tries to enter that
		/// lock, cannot read the replies meant for the setup commands. The steps run in order:
		/// open, enable notices, AT check, device identity, PDU mode, then the service-centre
		/// number if configuration left it empty. Each later step runs only while isSucc is still
		/// true. The return value comes from whichever ThreadWithState was built last.
		/// </summary>
		public int StartConnect()
		{
			lock (comLock)
			{
				try
				{
					Opened = Open();
					if (Opened)
					{
						// Listening starts before the AT check; the handler it attaches returns at
						// once while this method holds comLock.
						startInstantRecv();
						isSucc = getATAvailable();
						if (isSucc)
						{
							tws = new ThreadWithState(0);
						}
						else
						{
							isSucc = false;
							tws = new ThreadWithState(7);
						}
						if (isSucc)
						{
							isSucc = false;
							// The AT+CGMI and AT+CGMM replies give the manufacturer and model
							// text.
							string deviceInfo = GetDeviceName() + " " + GetDeviceType();
							if (deviceInfo.Length > 0)
							{
								isSucc = true;
							}
							if (isSucc)
							{
								tws = new ThreadWithState(deviceInfo + "已正常连接...");
							}
							else
							{
								tws = new ThreadWithState(5);
							}
						}
						if (isSucc)
						{
							isSucc = false;
							// AT+CMGF=0 selects PDU mode, which SendSMS and both decoding paths
							// rely on.
							isSucc = SetPDU();
						}
						if (isSucc)
						{
							isSucc = false;
							// An empty configured number is filled from the modem's own AT+CSCA?
							// setting; for example, the reply +CSCA: "+123456",145 yields 123456.
							if (sCenterNumber == "")
							{
								sCenterNumber = GetCenterNumber();
							}
						}
					}
				}
				catch (Exception ex)
				{
					SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "StartConnect_Exception", ex.Message);
				}
			}
			return tws.ThreadProc();
		}

		/// <summary>
		/// Writes one command and polls ReadExisting until the collected reply is longer than the
		/// command, so an echoed command alone does not end the wait. With a RetryTimeOut of 500
		/// and a RetryCount of 3 it polls up to four times, about 2 seconds. The echo is then
		/// removed and a trailing blank line plus OK is stripped; a reply with ERROR and no OK
		/// becomes empty.
		/// </summary>
		private string ExeATCommand(string p_ATCommand)
		{
			string response = string.Empty;
			int retry = 0;
			if (p_ATCommand != string.Empty)
			{
				_serialPort.Write(p_ATCommand);
				for (; retry <= p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					response += _serialPort.ReadExisting();
					if (response.Length > 0 && response.Length > p_ATCommand.Length)
					{
						response = response.Replace(p_ATCommand, string.Empty);
						break;
					}
				}
				if (response.IndexOf("OK") != -1)
				{
					response = response.Replace("\r\n\r\nOK", string.Empty);
				}
				else if (response.IndexOf("CMGS:") != -1)
				{
					response = response.Replace("CMGS:", string.Empty);
					response = response.Replace("\r\n\r\nOK", string.Empty);
				}
				else if (response.IndexOf("ERROR") != -1)
				{
					response = string.Empty;
				}
			}
			return response;
		}

		/// <summary>
		/// Same post-processing as ExeATCommand, but it always waits for all RetryCount+1 polls and
		/// collects everything the modem sends in that time.
		/// </summary>
		private string ExeATCommand2(string p_ATCommand)
		{
			string response = string.Empty;
			int retry = 0;
			if (p_ATCommand != string.Empty)
			{
				_serialPort.Write(p_ATCommand);
				for (; retry <= p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					response += _serialPort.ReadExisting();
				}
				if (response.IndexOf("OK") != -1)
				{
					response = response.Replace("\r\n\r\nOK", string.Empty);
				}
				else if (response.IndexOf("ERROR") != -1)
				{
					response = string.Empty;
				}
			}
			return response;
		}

		/// <summary>
		/// Stops at the first poll that shows OK, returning true, or ERROR, returning false.
		/// </summary>
		private bool ExeATCommand3(string p_ATCommand)
		{
			string response = string.Empty;
			int retry = 0;
			if (p_ATCommand != string.Empty)
			{
				_serialPort.Write(p_ATCommand);
				for (; retry <= p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					response += _serialPort.ReadExisting();
					if (response.IndexOf("OK") != -1)
					{
						return true;
					}
					if (response.IndexOf("ERROR") != -1)
					{
						return false;
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Waits one extra RetryTimeOut before polling. OK returns true and ERROR returns false;
		/// when both appear in the same read, OK wins.
		/// </summary>
		private bool ExeSendATCommand(string p_ATCommand)
		{
			string response = string.Empty;
			int retry = 0;
			if (p_ATCommand != string.Empty && _serialPort.IsOpen)
			{
				_serialPort.Write(p_ATCommand);
				Thread.Sleep(p_RetryTimeOut);
				for (; retry <= p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					response += _serialPort.ReadExisting();
					if (response.IndexOf("OK") != -1 || response.IndexOf("ERROR") != -1)
					{
						if (response.IndexOf("OK") != -1)
						{
							return true;
						}
						if (response.IndexOf("ERROR") != -1)
						{
							return false;
						}
					}
				}
			}
			return true;
		}

		/// <summary>
		/// Returns the digits of the service-centre address without the plus sign. It returns an
		/// empty string if OK never arrives, the reply does not match the pattern, or the port
		/// throws.
		/// </summary>
		public string GetCenterNumber()
		{
			result = string.Empty;
			try
			{
				_serialPort.Write("AT+CSCA?\r");
				for (int retry = 0; retry < p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					result += _serialPort.ReadExisting();
					if (result.IndexOf("OK") != -1)
					{
						result = result.Replace("\r\n\r\nOK", "");
						// Matches a line such as +CSCA: "+123456",145 and captures only the digits
						// after the plus.
						Regex regex = new Regex("(\\+CSCA: \"\\+(?<smscadr>\\d+)\",\\d+)");
						Match match = regex.Match(result);
						if (!match.Success)
						{
							result = string.Empty;
							break;
						}
						result = match.Groups["smscadr"].Value;
						break;
					}
				}
			}
			catch (Exception)
			{
			}
			return result;
		}

		/// <summary>
		/// Sends a bare AT and returns true once OK appears within RetryCount polls; an exception
		/// is logged and gives false.
		/// </summary>
		private bool getATAvailable()
		{
			bool available = false;
			try
			{
				_serialPort.Write("AT\r");
				for (int retry = 0; retry < p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					result += _serialPort.ReadExisting();
					if (result.IndexOf("OK") != -1)
					{
						available = true;
						break;
					}
				}
				return available;
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "GetATAvailable_Exception", ex.Message);
				return available;
			}
		}

		/// <summary>
		/// The echoed command and the trailing OK are removed; any other line breaks stay in the
		/// returned text.
		/// </summary>
		public string GetDeviceName()
		{
			result = string.Empty;
			try
			{
				_serialPort.Write("AT+CGMI\r");
				for (int retry = 0; retry < p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					result += _serialPort.ReadExisting();
					if (result.IndexOf("OK") != -1)
					{
						result = result.Replace("AT+CGMI", "");
						result = result.Replace("\r\n\r\nOK", "");
						break;
					}
				}
			}
			catch (Exception)
			{
			}
			return result;
		}

		public string GetDeviceType()
		{
			result = string.Empty;
			try
			{
				_serialPort.Write("AT+CGMM\r");
				for (int retry = 0; retry < p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					result += _serialPort.ReadExisting();
					if (result.IndexOf("OK") != -1)
					{
						result = result.Replace("AT+CGMM", "");
						result = result.Replace("\r\n\r\nOK", "");
						break;
					}
				}
			}
			catch (Exception)
			{
			}
			return result;
		}

		/// <summary>
		/// Returns true once OK appears within RetryCount polls.
		/// </summary>
		private bool SetPDU()
		{
			bool pduSet = false;
			string command = "AT+CMGF=0\r";
			_serialPort.Write(command);
			for (int retry = 0; retry < p_RetryCount; retry++)
			{
				Thread.Sleep(p_RetryTimeOut);
				result += _serialPort.ReadExisting();
				if (result.IndexOf("OK") != -1)
				{
					pduSet = true;
					break;
				}
			}
			return pduSet;
		}

		/// <summary>
		/// Sends SmsInfo's content to each comma-separated number in turn, reusing the same SmsInfo
		/// object. It overwrites CellNumber, SendType, SmsNo and SmsContent for each send, so
		/// afterwards the object holds the last number and the last part. The content is split by
		/// SMSUtil.SubStrByChar2, and each part is sent and written to the database separately.
		/// </summary>
		private void DoSend()
		{
			try
			{
				newLine = " :" + DateTime.Now.ToString(AppConst.DateFormatLong);
				string[] cellNumbers = SmsInfo.CellNumber.Split(new char[] { ',' });
				string content = SmsInfo.SmsContent;
				string[] contentParts = SMSUtil.SubStrByChar2(content);
				// total counts every comma-separated entry, including empty ones; empty entries
				// are skipped without sending.
				int total = cellNumbers.Length;
				int succeeded = 0;
				bool sent = false;
				for (int index = 0; index < total; index++)
				{
					if (cellNumbers[index] != "")
					{
						SmsInfo.CellNumber = cellNumbers[index];
						SmsInfo.SendType = 0;
						SmsInfo.SmsNo = index;
						if (contentParts.Length > 1)
						{
							foreach (string part in contentParts)
							{
								SmsInfo.SmsContent = part;
								sent = SendSMS(SmsInfo);
								if (sent)
								{
									succeeded++;
								}
								WriteSMSToDb(false, SmsInfo);
							}
						}
						else
						{
							SmsInfo.SmsContent = contentParts[0];
							sent = SendSMS(SmsInfo);
							if (sent)
							{
								succeeded++;
							}
							WriteSMSToDb(false, SmsInfo);
						}
					}
				}
				// Stores a completion message in the ASP.NET session, carrying the success count
				// and total minus successes.
				HttpContext.Current.Session["SmsStatus"] = "短信息发送完毕!(成功发送:" + succeeded + ",失败发送:" + (total - succeeded) + ")" + newLine;
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "DoSend_Exception", ex.Message.ToString());
			}
		}

		/// <summary>
		/// AT+CMGD=&lt;index&gt; deletes one stored message. Returns true on OK and false on ERROR,
		/// no reply, or an exception.
		/// </summary>
		private bool delSMS(short smsIndex)
		{
			try
			{
				result = string.Empty;
				isSucc = false;
				_serialPort.Write("AT+CMGD=" + smsIndex + "\r");
				for (int retry = 0; retry < p_RetryCount; retry++)
				{
					Thread.Sleep(p_RetryTimeOut);
					result += _serialPort.ReadExisting();
					if (result.IndexOf("OK") != -1)
					{
						isSucc = true;
						break;
					}
					if (result.IndexOf("ERROR") != -1)
					{
						break;
					}
				}
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "DelSms_Exception", ex.Message.ToString());
				return false;
			}
			return isSucc;
		}

		/// <summary>
		/// Copies the shared connection into _dbcon before sending, so WriteSMSToDb and DBMail use
		/// it.
		/// </summary>
		public void startInstantSend()
		{
			_dbcon = sDbcon;
			newLine = " :" + DateTime.Now.ToString(AppConst.DateFormatLong);
			Opened = true;
			if (Opened)
			{
				DoSend();
			}
		}

		/// <summary>
		/// Copies the shared connection and runs DoLoopSend only while Opened is set.
		/// </summary>
		public void startLoopSend()
		{
			_dbcon = sDbcon;
			if (Opened)
			{
				DoLoopSend();
			}
		}

		/// <summary>
		/// Attaches RecvHandle to ReceiveMessageEvent and starts listening for notices; nothing
		/// happens unless the port is open.
		/// </summary>
		private void startInstantRecv()
		{
			_dbcon = sDbcon;
			if (Opened)
			{
				ReceiveMessageEvent += new ReceiveMessageHandle(RecvHandle);
				ListenRecvStart();
			}
		}

		public void startLoopRecv()
		{
			_dbcon = sDbcon;
			if (Opened)
			{
				DoLoopRecv();
			}
		}

		/// <summary>
		/// Builds the connection from four configuration keys. The result is kept in the static
		/// sDbcon and copied into _dbcon by the start methods.
		/// </summary>
		private static SqlConnection Conect_DB()
		{
			string serverName = SMSUtil.gCfgInfo("ServerName");
			string databaseName = SMSUtil.gCfgInfo("DataBaseName");
			string roleName = SMSUtil.gCfgInfo("RoleName");
			string rolePassword = SMSUtil.gCfgInfo("RolePassword");
			Cls_ConnectDb connectDb = new Cls_ConnectDb();
			connectDb.ServerName = serverName;
			connectDb.DatabaseName = databaseName;
			connectDb.User_uid = roleName;
			connectDb.User_Pwd = rolePassword;
			return connectDb.Connect();
		}

		/// <summary>
		/// Takes comLock, then the queue's own lock, and drains the queue, pausing InstantInterval
		/// ms after each item. SendType 0 items are sent and logged. SendType 1 items get
		/// SMSSuccess or SMSFailure from the sent flag and are passed to SetSMSStatus.
		/// </summary>
		private void SendSMSThreadProc(object SMSObject)
		{
			lock (comLock)
			{
				try
				{
					lock (SMSQueue)
					{
						bool sent = false;
						SMSInfo smsInfo = null;
						while (SMSQueue.Count > 0)
						{
							smsInfo = (SMSInfo)SMSQueue.Dequeue();
							if (smsInfo.SendType == 0)
							{
								sent = SendSMS(smsInfo);
								WriteSMSToDb(false, smsInfo);
							}
							else if (smsInfo.SendType == 1)
							{
								if (sent)
								{
									smsInfo.Status = (int)SMSStatus.SMSSuccess;
								}
								else
								{
									smsInfo.Status = (int)SMSStatus.SMSFailure;
								}
								SetSMSStatus(smsInfo);
							}
							SMSCount += 1;
							Thread.Sleep(InstantInterval);
						}
					}
				}
				catch (Exception ex)
				{
					SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "SendSMSThreadProc_Exception", ex.Message);
					// On an exception the counter is decremented and a failure message is put in
					// the session.
					SMSCount -= 1;
					HttpContext.Current.Session["SmsStatus"] = "短信息发送失败!" + newLine;
				}
			}
		}

		/// <summary>
		/// A two-stage PDU-mode send: AT+CMGS with the length the PDU builder reports in nLength, a
		/// wait for the modem's "&gt; " prompt, then the PDU itself. Returns false when the number
		/// fails CheckCellNumber, when no prompt arrives within RetryCount polls, when ERROR comes
		/// back, or on an exception.
		/// </summary>
		private bool SendSMS(SMSInfo smsInfo)
		{
			lock (comLock)
			{
				try
				{
					result = string.Empty;
					isSucc = false;
					if (!SMSUtil.CheckCellNumber(smsInfo.CellNumber))
					{
						return isSucc;
					}
					string pdu = pduDecode.smsDecodedsms(sCenterNumber, smsInfo.CellNumber, smsInfo.SmsContent);
					string command = string.Format("AT+CMGS={0}\r", pduDecode.nLength);
					_serialPort.Write(command);
					for (int retry = 0; retry < p_RetryCount; retry++)
					{
						Thread.Sleep(p_RetryTimeOut);
						result += _serialPort.ReadExisting();
						if (result.Length > 0 && result.EndsWith("> "))
						{
							isSucc = true;
							break;
						}
					}
					if (!isSucc)
					{
						return false;
					}
					isSucc = true;
					result = string.Empty;
					command = string.Format("{0}\u001A\n\r", pdu);
					_serialPort.Write(command);
					for (int retry = 0; retry < p_RetryCount; retry++)
					{
						Thread.Sleep(p_RetryTimeOut);
						result += _serialPort.ReadExisting();
						if (result.IndexOf("OK") != -1)
						{
							break;
						}
						if (result.IndexOf("ERROR") != -1)
						{
							isSucc = false;
							break;
						}
					}
				}
				catch (Exception ex)
				{
					SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "SendSMS_Exception", ex.Message);
					isSucc = false;
				}
			}
			return isSucc;
		}

		/// <summary>
		/// Reads the stored message at the notified index with AT+CMGR, decodes its PDU, files it,
		/// and then deletes it from modem storage with AT+CMGD. An index of 0 or less, or a closed
		/// port, is ignored; a message that fails to decode is left in storage.
		/// </summary>
		public void RecvHandle(object sender, RecvMsgEventArgs e)
		{
			try
			{
				string message = string.Empty;
				if (Opened && e.SmsIndex > 0)
				{
					message = ExeATCommand(string.Format("AT+CMGR={0}\r", e.SmsIndex));
					if (message.Length > 0 && message.IndexOf("+CMGR:") != -1)
					{
						// Captures the PDU hex line after the +CMGR header; if the pattern does
						// not match, the whole reply is passed to the decoder.
						Regex regex = new Regex("(?:CMGR: (?<index>\\d+),,\\d+\r\n(?<sms>\\S+)\r\n)");
						Match match = regex.Match(message);
						if (match.Success)
						{
							message = match.Groups["sms"].Value;
						}
						string cellNumber = string.Empty;
						string content = string.Empty;
						string prefixName = string.Empty;
						DateTime sendTime = new DateTime();
						string centerNumber = string.Empty;
						PDUCoding.GSMCode gsmCode = PDUCoding.GSMCode.Bit7;
						if (pduEncode.DecodingMsg(message, ref cellNumber, ref content, ref sendTime, ref gsmCode, ref centerNumber))
						{
							SMSInfo smsInfo = new SMSInfo();
							// The +86 prefix is removed, so numbers are stored without it.
							smsInfo.CellNumber = cellNumber.Replace("+86", "");
							smsInfo.SmsContent = content;
							smsInfo.HandleTime = sendTime;
							smsInfo.SmsNo = 0;
							smsInfo.ToName = "";
							content = content.Replace("\0", "");
							// A parsed message is written with its prefix stored as SmsNo when
							// numeric, or as ToName otherwise. Anything else, P# mail requests
							// included, goes to OtherSMStoDb.
							if (SetSmsField(content, ref content, ref prefixName, smsInfo))
							{
								if (SMSUtil.IsNumeric(prefixName))
								{
									smsInfo.SmsNo = int.Parse(prefixName);
								}
								else
								{
									smsInfo.ToName = prefixName;
								}
								smsInfo.SmsContent = content.Replace("\0", "");
								WriteSMSToDb(true, smsInfo);
							}
							else
							{
								OtherSMStoDb(smsInfo);
							}
							ExeATCommand("AT+CMGD=" + e.SmsIndex + "\r");
						}
					}
				}
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "RecvHandle_Exception", ex.Message.ToString());
			}
		}

		/// <summary>
		/// Lists received unread messages with AT+CMGL=0 (stat 0 in PDU mode) and decodes each into
		/// an SMSInfo keyed by its storage index. It then deletes every listed message from the
		/// modem. Returns null when there is no OK, no matching entry, or an exception; for
		/// example, a repeated index makes Hashtable.Add throw.
		/// </summary>
		private Hashtable ListUnReadSMS()
		{
			lock (comLock)
			{
				try
				{
					result = string.Empty;
					isSucc = false;
					_serialPort.Write("AT+CMGL=0\r");
					for (int retry = 0; retry < p_RetryCount; retry++)
					{
						Thread.Sleep(p_RetryTimeOut);
						result += _serialPort.ReadExisting();
						if (result.IndexOf("OK") != -1)
						{
							isSucc = true;
							break;
						}
						if (result.IndexOf("ERROR") != -1)
						{
							break;
						}
					}
					if (!isSucc)
					{
						return null;
					}
					// Each entry is a header line, +CMGL: index,stat,,length, followed by the PDU
					// line; the index and the PDU are captured.
					Regex regex = new Regex("(?:CMGL: (?<index>\\d+),\\d+,,\\d+\r\n(?<sms>\\S+)\r\n)");
					MatchCollection matches = regex.Matches(result);
					Hashtable messages = new Hashtable(10);
					string pdu = "";
					short smsIndex = 0;
					SMSInfo smsInfo = null;
					foreach (Match match in matches)
					{
						smsIndex = short.Parse(match.Groups["index"].Value);
						pdu = match.Groups["sms"].Value;
						smsInfo = pduEncode.DecodingMsg(pdu, smsIndex);
						messages.Add(smsIndex, smsInfo);
					}
					if (messages.Count == 0)
					{
						return null;
					}
					// Deletion starts only after every entry has been decoded, so an exception
					// during decoding leaves all the messages on the modem.
					foreach (short index in messages.Keys)
					{
						delSMS(index);
					}
					return messages;
				}
				catch (Exception ex)
				{
					SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "ListUnReadSMS_Exception", ex.Message);
					return null;
				}
			}
		}

		/// <summary>
		/// Polls for unread messages while switchSMS is true, sleeping LoopInterval only when
		/// nothing came back. Texts with a T# or R# prefix, and P# mail requests, go to
		/// WriteSMSToDb; the rest go to OtherSMStoDb. On exit the finally block sends AT+CMGD=1,3,
		/// which deletes the read, sent and unsent stored messages.
		/// </summary>
		private void DoLoopRecv()
		{
			try
			{
				try
				{
					while (switchSMS)
					{
						Hashtable messages = ListUnReadSMS();
						if (messages == null || messages.Count == 0)
						{
							Thread.Sleep(LoopInterval);
						}
						else
						{
							SMSInfo smsInfo = null;
							foreach (SMSInfo item in messages.Values)
							{
								smsInfo = item;
								if (SetSmsField(ref smsInfo))
								{
									WriteSMSToDb(true, smsInfo);
								}
								else
								{
									OtherSMStoDb(smsInfo);
								}
							}
						}
					}
				}
				catch (Exception ex)
				{
					SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "DoLoopRecv_Exception", ex.Message.ToString());
				}
			}
			finally
			{
				ExeATCommand("AT+CMGD=1,3\r");
			}
		}

		/// <summary>
		/// Strips all whitespace, then looks for a prefix. For T# or R#, the text must split by #
		/// into exactly two fields, which become prefixname and smscontent; for example,
		/// "T#12#hello" gives prefix 12 and content hello. A P# text is split into mail fields for
		/// DBMail.M_NewMail, and a success or failure reply is texted back. That P# path returns
		/// false, as does any text without a usable prefix.
		/// </summary>
		private bool SetSmsField(string str, ref string smscontent, ref string prefixname, SMSInfo smsinfo)
		{
			try
			{
				Regex regex = new Regex("\\s+");
				str = regex.Replace(str, "");
				// The pattern means ^T#, or R#, or P#: only T# is anchored to the start, and
				// Replace removes every occurrence of any of them.
				regex = new Regex("^T#|R#|P#", RegexOptions.IgnoreCase);
				if (regex.IsMatch(str))
				{
					// The non-short-circuit | runs both tests; the result is the same as ||.
					if (str.StartsWith("T", StringComparison.CurrentCultureIgnoreCase) | str.StartsWith("R", StringComparison.CurrentCultureIgnoreCase))
					{
						str = regex.Replace(str, "");
						regex = new Regex("#");
						string[] fields = regex.Split(str);
						if (fields.Length == 2)
						{
							prefixname = fields[0];
							smscontent = fields[1];
							return true;
						}
					}
					else if (str.StartsWith("P", StringComparison.CurrentCultureIgnoreCase))
					{
						str = regex.Replace(str, "");
						regex = new Regex("#");
						string[] mailFields = regex.Split(str);
						DBMail mail = new DBMail();
						mail.TempConn = _dbcon;
						mail.UID = Init_Uid;
						mail.PSW = Init_Psw;
						if (mail.M_NewMail(mailFields))
						{
							smsinfo.SmsContent = "短信流程邮件提交成功!";
						}
						else
						{
							smsinfo.SmsContent = "短信流程邮件提交信息有误,提交失败,请检查修正后重新发送!";
						}
						// The reply goes to smsinfo.CellNumber, the number the message came from.
						SendSMS(smsinfo);
						return false;
					}
				}
				return false;
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "SetSmsField_Exception", ex.Message.ToString());
				return false;
			}
		}

		/// <summary>
		/// Same prefix handling as the other overload, but it works on the SMSInfo itself. T# and
		/// R# texts set SmsNo or ToName and replace SmsContent. P# texts are replaced by the mail
		/// reply, which is also sent back. Both paths return true.
		/// </summary>
		private bool SetSmsField(ref SMSInfo smsInfo)
		{
			try
			{
				isSucc = false;
				string content = smsInfo.SmsContent;
				string newContent = "";
				Regex regex = new Regex("\\s+");
				content = regex.Replace(content, "");
				regex = new Regex("^T#|R#|P#", RegexOptions.IgnoreCase);
				if (regex.IsMatch(content))
				{
					if (content.StartsWith("T", StringComparison.CurrentCultureIgnoreCase) | content.StartsWith("R", StringComparison.CurrentCultureIgnoreCase))
					{
						string prefixName = "";
						content = regex.Replace(content, "");
						regex = new Regex("#");
						string[] fields = regex.Split(content);
						if (fields.Length == 2)
						{
							prefixName = fields[0];
							newContent = fields[1];
							if (SMSUtil.IsNumeric(prefixName))
							{
								smsInfo.SmsNo = int.Parse(prefixName);
							}
							else
							{
								smsInfo.ToName = prefixName;
							}
							smsInfo.SmsContent = newContent;
							isSucc = true;
						}
					}
					else if (content.StartsWith("P", StringComparison.CurrentCultureIgnoreCase))
					{
						content = regex.Replace(content, "");
						regex = new Regex("#");
						string[] mailFields = regex.Split(content);
						DBMail mail = new DBMail();
						mail.TempConn = _dbcon;
						mail.UID = Init_Uid;
						mail.PSW = Init_Psw;
						if (mail.M_NewMail(mailFields))
						{
							newContent = "短信流程邮件提交成功!";
						}
						else
						{
							newContent = "短信流程邮件提交信息有误,提交失败,请检查修正后重新发送!";
						}
						smsInfo.SmsContent = newContent;
						SendSMS(smsInfo);
						isSucc = true;
					}
				}
				return isSucc;
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "SetSmsField_Exception", ex.Message);
				return isSucc;
			}
		}

		/// <summary>
		/// Runs on the port's event thread. If comLock is busy, the call returns at once and leaves
		/// the incoming bytes unread. Otherwise it waits RetryTimeOut, reads, and raises
		/// ReceiveMessageEvent once per +CMTI notice in the data.
		/// </summary>
		private void GetDataReceive(object sender, SerialDataReceivedEventArgs e)
		{
			try
			{
				if (!Monitor.TryEnter(comLock))
				{
					return;
				}
				try
				{
				string received = string.Empty;
				Thread.Sleep(p_RetryTimeOut);
				received = _serialPort.ReadExisting();
				int smsIndex = 0;
				if (received.Length > 0 && received.IndexOf("+CMTI:") != -1)
				{
					try
					{
						// Example: "\r\n+CMTI: "SM",3\r\n" loses its line breaks, Remove drops the
						// leading plus, splitting on + gives one notice, and the field after its
						// first comma gives index 3. Two notices in one read yield two events.
						received = received.Replace("\r\n", "").Remove(0, 1);
						string[] notices = received.Split(new char[] { '+' });
						foreach (string notice in notices)
						{
							smsIndex = short.Parse(notice.Split(new char[] { ',' })[1]);
							if (ReceiveMessageEvent != null)
							{
								RecvMsgEventArgs args = new RecvMsgEventArgs(smsIndex);
								OnReceive(args);
							}
						}
					}
					catch
					{
					}
				}
				}
				finally
				{
					// Released in finally, so an exception while parsing never leaves comLock
					// held.
					Monitor.Exit(comLock);
				}
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "ReceiveSMS_Exception", ex.Message);
			}
		}

		/// <summary>
		/// Raises ReceiveMessageEvent only when it has subscribers.
		/// </summary>
		protected virtual void OnReceive(RecvMsgEventArgs e)
		{
			if (ReceiveMessageEvent != null)
			{
				ReceiveMessageEvent(this, e);
			}
		}
	}

	/// <summary>
	/// Carries the storage index from a +CMTI notice to RecvHandle.
	/// </summary>
	public class RecvMsgEventArgs : EventArgs
	{
		private int _smsIndex;

		public RecvMsgEventArgs(int Sms_Index)
		{
			_smsIndex = Sms_Index;
		}

		public int SmsIndex
		{
			get { return _smsIndex; }
		}
	}
}
