/*
 * Builds a small window by hand in the constructor: a log box with a Connect button, phone and
 * message boxes with a Send button, and a received-text box with a Recv button. Main runs that
 * form on an STA thread. Each click handler works through the shared SMS.Instance object or
 * SchedulerAgent. Connect and Send then copy the static SMS.statusInfo into the log box. Send
 * fills an SMSInfo from the two input boxes and sets it, an opened SQL connection and credentials
 * on the shared instance before calling startInstantSend. ShowMe moves text updates onto the UI
 * thread.
 */
namespace _mireMexSMS
{
    using System;
    using System.ComponentModel;
    using System.Windows.Forms;
    using System.Drawing;

    public class Form1 : System.Windows.Forms.Form
    {
        private System.Windows.Forms.Button btnConnect;
        private System.Windows.Forms.TextBox txtSendLog;
        private System.Windows.Forms.TextBox txtRecvPhone;
        private System.Windows.Forms.TextBox txtSendContent;
        private System.Windows.Forms.TextBox txtRecvContent;
        private System.Windows.Forms.Button btnSend;
        private System.Windows.Forms.Button btnRecv;

        private System.ComponentModel.IContainer components;

        public Form1()
        {
            this.Width = 500;
            this.Height = 500;
            txtSendLog = new System.Windows.Forms.TextBox();
            txtSendLog.BackColor = SystemColors.WindowText;
            txtSendLog.ForeColor = Color.Lime;
            // Boxes sit at x=10 and buttons at x=112, stacked downward: the log at y=17 (104 tall,
            // so it ends at 121), Connect at 130, phone at 170, message at 200, Send at 230,
            // received text at 270 and Recv at 300.
            txtSendLog.Location = new System.Drawing.Point(10, 17);
            txtSendLog.Multiline = true;
            txtSendLog.Name = "txtSendLog";
            txtSendLog.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            txtSendLog.Size = new System.Drawing.Size(280, 104);
            txtSendLog.TabIndex = 4;
            txtSendLog.Text = "";

            btnConnect = new System.Windows.Forms.Button();
            btnConnect.Location = new System.Drawing.Point(112, 130);
            btnConnect.Name = "btnConnect";
            btnConnect.TabIndex = 15;
            btnConnect.Text = "Connect";
            btnConnect.Click += new EventHandler(btnConnect_Click);

            this.Controls.Add(txtSendLog);
            this.Controls.Add(btnConnect);
            
            txtRecvPhone = new System.Windows.Forms.TextBox();
            txtRecvPhone.BackColor = SystemColors.WindowText;
            txtRecvPhone.ForeColor = Color.Lime;
            txtRecvPhone.Location = new System.Drawing.Point(10, 170);
            txtRecvPhone.Multiline = true;
            txtRecvPhone.Name = "txtRecvPhone";
            txtRecvPhone.Size = new System.Drawing.Size(280, 20);
            txtRecvPhone.TabIndex = 4;
            txtRecvPhone.Text = "";

            txtSendContent = new System.Windows.Forms.TextBox();
            txtSendContent.BackColor = SystemColors.WindowText;
            txtSendContent.ForeColor = Color.Lime;
            txtSendContent.Location = new System.Drawing.Point(10, 200);
            txtSendContent.Multiline = true;
            txtSendContent.Name = "txtSendContent";
            txtSendContent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            txtSendContent.Size = new System.Drawing.Size(280, 30);
            txtSendContent.TabIndex = 4;
            txtSendContent.Text = "";

            btnSend = new System.Windows.Forms.Button();
            btnSend.Location = new System.Drawing.Point(112, 230);
            btnSend.Name = "btnSend";
            btnSend.TabIndex = 15;
            btnSend.Text = "Send";
            btnSend.Click += new EventHandler(btnSend_Click);

            txtRecvContent = new System.Windows.Forms.TextBox();
            txtRecvContent.BackColor = SystemColors.WindowText;
            txtRecvContent.ForeColor = Color.Lime;
            txtRecvContent.Location = new System.Drawing.Point(10, 270);
            txtRecvContent.Multiline = true;
            txtRecvContent.Name = "txtSendContent";
            txtRecvContent.ScrollBars = System.Windows.Forms.ScrollBars.Vertical;
            txtRecvContent.Size = new System.Drawing.Size(280, 30);
            txtRecvContent.TabIndex = 4;
            txtRecvContent.Text = "";

            btnRecv = new System.Windows.Forms.Button();
            btnRecv.Location = new System.Drawing.Point(112, 300);
            btnRecv.Name = "btnRecv";
            btnRecv.TabIndex = 15;
            btnRecv.Text = "Recv";
            btnRecv.Click += new EventHandler(btnRecv_Click);


            this.Controls.Add(txtRecvPhone);
            this.Controls.Add(txtSendContent);
            this.Controls.Add(btnSend);
            this.Controls.Add(txtRecvContent);
            this.Controls.Add(btnRecv);
        }

        [STAThread]
        static void Main()
        {
            // Application.Run blocks until the form is closed.
            Application.Run(new Form1());
        }

        private void btnConnect_Click(System.Object sender, System.EventArgs e)
        {
            SchedulerAgent.startTask();
            // statusInfo is static and is read only after startTask returns, so the box shows
            // whatever it holds at that moment.
            txtSendLog.Text = SMS.statusInfo;
        }

        private void btnSend_Click(System.Object sender, System.EventArgs e)
        {
            // The text is used as typed; nothing here rejects an empty phone number or message.
            string receiverPhone = txtRecvPhone.Text;
            string content = txtSendContent.Text;
            SMSInfo smsInfo = new SMSInfo();
            smsInfo.CellNumber = receiverPhone;
            smsInfo.SmsContent = content;

			// Every Send click reuses the same instance and overwrites its SmsInfo, Dbcon and
			// credentials, opening a fresh connection each time.
			SMS sms = SMS.Instance;
			sms.SmsInfo = smsInfo;
			// If getDbcon throws, the handler exits before startInstantSend and the log box keeps
			// its old text.
			sms.Dbcon = getDbcon();
			sms.UID = 10001;
			sms.PSW = "YOUR_SMS_PASSWORD_HASH";
			sms.startInstantSend();

            txtSendLog.Text = SMS.statusInfo;
        }
		
		private void btnRecv_Click(System.Object sender, System.EventArgs e)
        {
			
			SMS sms = SMS.Instance;
			// StartConnect runs only while SMS.Opened is false, but startLoopRecv is called on
			// every Recv click.
			if(!SMS.Opened)
			{
				sms.StartConnect();
			}

			sms.startLoopRecv();
        }
		/// <summary>
		/// The connection is returned already open, to the database of the SMS settings. If the
		/// server cannot be reached, Open throws SqlException into the Send click handler.
		/// </summary>
		private System.Data.SqlClient.SqlConnection getDbcon()
		{
			// Joins four configuration values into "Data Source=…;uid=…;pwd=…;Initial Catalog=…",
			// in that order.
			string str = "Data Source=" + SMSUtil.gCfgInfo("ServerName") + ";uid=" + SMSUtil.gCfgInfo("RoleName") + ";pwd=" + SMSUtil.gCfgInfo("RolePassword") + ";Initial Catalog=" + SMSUtil.gCfgInfo("DataBaseName");
            System.Data.SqlClient.SqlConnection cn2 = new System.Data.SqlClient.SqlConnection(str);
            cn2.Open();
            return cn2;
		}
		/// <summary>
		/// Loops without end. On each pass it holds the form's monitor, wakes one thread waiting on
		/// it, and posts the current SMS.statusInfo to txtRecvContent. Run on the UI thread, it
		/// would never return and the window would freeze.
		/// </summary>
		private void showRecvInfo()
		{
			while(true)
				{
					lock(this)
					{
						System.Threading.Monitor.Pulse(this);
						ShowMe(SMS.statusInfo,this.txtRecvContent); 
					}
				}
		}
		/// <summary>
		/// Has the same signature as ShowMe, so BeginInvoke can call ShowMe again with the same two
		/// arguments.
		/// </summary>
		delegate void StringParameterDelegate(string val1,TextBox txt1);
		private void ShowMe(string val,TextBox txt)
        {
            // Called off the UI thread, BeginInvoke queues ShowMe on the UI thread and returns
            // without waiting. The queued call sees InvokeRequired as false and sets the text.
            if (this.InvokeRequired)
            {
                BeginInvoke(new StringParameterDelegate(ShowMe), val,txt);
                return;
            }
            
            txt.Text = val;
            // Moves the caret to the end so that ScrollToCaret brings the newest text into view.
            txt.SelectionStart = txt.Text.Length;
            txt.ScrollToCaret();
        }

        protected override void Dispose(bool disposing)
        {
            // disposing is true only when called through Dispose(). From the finalizer it is
            // false, and managed components are left alone.
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        /// <summary>
        /// Sets font-based scaling from a 6×12 base and a 328×333 client area, inside
        /// SuspendLayout/ResumeLayout so that layout runs once.
        /// </summary>
        private void InitializeComponent()
        {
            this.SuspendLayout();
            // Form1

            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(328, 333);
            this.Name = "Form1";
            this.Text = "Form1";
            this.ResumeLayout(false);
        }
    }
}
