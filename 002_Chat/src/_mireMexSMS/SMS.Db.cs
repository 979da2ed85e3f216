using System;
using System.Data;
using System.Threading;
using static ZaltaTro.ClTo_I;
using static ZaltaTro.ClTo_S;

namespace _mireMexSMS
{
	/// <summary>
	/// The database side of SMS: the account the scheduler works under, the SMS table (through the
	/// procedures SMSreceive, SMSsendGet and SMSsendOK) and the loop that sends what waits there.
	/// In the SMS table a message to send is filed with ID -9999 (as the site's SMS page does) and
	/// waits with status 0 until the loop has sent it (9) or failed (7); a received message is
	/// filed with the number of the message it answers (0 for none) and its addressee's name.
	/// </summary>
	public partial class SMS
	{
		private const int SendQueueID = -9999;

		/// <summary>
		/// The account (Init_Uid, Init_Psw) under which the scheduler files and reads messages: the
		/// named user, looked up with an empty password as the site's guest login does.
		/// </summary>
		private void SetUidPsw(string userName)
		{
			Cls_IsUserName isUser = new Cls_IsUserName();
			isUser.UserName = userName;
			isUser.Password = "";
			Init_Uid = isUser.IsUserName(ref sDbcon);
			Init_Psw = isUser.UPW;
		}

		/// <summary>
		/// Files a message: a received one (T#/R# form) for its addressee, or one just sent through
		/// the modem by DoSend, under the sender (UID, PSW) with the result of SendSMS.
		/// </summary>
		private void WriteSMSToDb(bool received, SMSInfo smsInfo)
		{
			clsSMSrcv = new Cls_SMSreceive();
			clsSMSrcv.OperationUid = received ? Init_Uid : UID;
			clsSMSrcv.Password = received ? Init_Psw : PSW;
			clsSMSrcv.ID = received ? smsInfo.SmsNo : SendQueueID;
			clsSMSrcv.Mphone = smsInfo.CellNumber;
			clsSMSrcv.Subject = smsInfo.SmsContent;
			clsSMSrcv.ToName = smsInfo.ToName;
			DataTable dt = clsSMSrcv.SMSreceive(ref _dbcon);
			if (!received && dt != null && dt.Rows.Count > 0)
			{
				SMSInfo sent = new SMSInfo();
				sent.SmsNo = Convert.ToInt32(dt.Rows[0]["ID"]);
				sent.Status = (short)(isSucc ? SMSStatus.SMSSuccess : SMSStatus.SMSFailure);
				SetSMSStatus(sent, UID, PSW);
			}
		}

		/// <summary>A received message in no known form: filed for no one in particular.</summary>
		private void OtherSMStoDb(SMSInfo smsInfo)
		{
			smsInfo.SmsNo = 0;
			smsInfo.ToName = "";
			WriteSMSToDb(true, smsInfo);
		}

		/// <summary>Sets the status of the message numbered SmsNo in the SMS table.</summary>
		private void SetSMSStatus(SMSInfo smsInfo)
		{
			SetSMSStatus(smsInfo, Init_Uid, Init_Psw);
		}

		/// <summary>
		/// The same under the given account: a page's send sets it under its user, as ZaltaTro keeps the
		/// operator set on its classes in the request's session.
		/// </summary>
		private void SetSMSStatus(SMSInfo smsInfo, int uid, string psw)
		{
			clsSMSsta = new Cls_SMSsendOK();
			clsSMSsta.OperationUid = uid;
			clsSMSsta.Password = psw;
			clsSMSsta.ID = smsInfo.SmsNo;
			clsSMSsta.Status = smsInfo.Status;
			clsSMSsta.SMSsendOK(ref _dbcon);
		}

		/// <summary>
		/// While SMS is switched on: sends every message waiting in the SMS table and sets its
		/// status, then waits LoopInterval.
		/// </summary>
		private void DoLoopSend()
		{
			try
			{
				while (switchSMS)
				{
					clsSMSlist = new Cls_SMSsendGet();
					clsSMSlist.OperationUid = Init_Uid;
					clsSMSlist.Password = Init_Psw;
					clsSMSlist.Status = (short)SMSStatus.SMSOriginal;
					DataTable waiting = clsSMSlist.SMSsendGet(ref _dbcon);
					if (waiting != null)
					{
						foreach (DataRow row in waiting.Rows)
						{
							SMSInfo smsInfo = new SMSInfo();
							smsInfo.SmsNo = Convert.ToInt32(row["ID"]);
							smsInfo.CellNumber = row["Mphone"].ToString();
							smsInfo.SmsContent = row["Subject"].ToString();
							smsInfo.ToName = row["ToName"].ToString();
							smsInfo.SendType = 1;
							smsInfo.Status = (short)(SendSMS(smsInfo) ? SMSStatus.SMSSuccess : SMSStatus.SMSFailure);
							SetSMSStatus(smsInfo);
							SMSCount += 1;
							Thread.Sleep(InstantInterval);
						}
					}
					Thread.Sleep(LoopInterval);
				}
			}
			catch (Exception ex)
			{
				SMSUtil.WriteDebugInfo("SMSDebug.ini", "SmSDebug", "DoLoopSend_Exception", ex.Message);
			}
		}
	}
}
