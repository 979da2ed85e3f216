/*
 * Shows the tracking history of one item picked by query-string values and lets the user log
 * follow-up actions on it. On the first load, Page_Load reads the catalog header into labels and
 * copies the trace rows into an HTML-encoded table bound to pTgrid. It then builds a recipient
 * table, finds the row whose MailID matches the query value, copies that row's raw values into
 * hidden fields for client script, and wraps its cells in highlight markup. The three Ajax methods
 * each take a connection from a new ClsPub and insert a trace record with a fixed Mode, and
 * PromptInfo also adds a prompt record. button5's click marks in-process recipients as processed,
 * then writes script that refreshes the opener and closes the window.
 */
using System;
using System.Data;
using System.Web;
using System.Web.SessionState;
using System.Web.UI;
using System.Web.UI.WebControls;
using System.Web.UI.HtmlControls;
using System.Data.SqlClient;
using GARRAVEX;
using GARRAVEX.ProcessMail;
using GARRAVEX.UserConn;
using static ZaltaTro.ClTo_G;
using static ZaltaTro.ClTo_A;
using static ZaltaTro.ClTo_P;

    public partial class ProcessMail_ProcessTrace : System.Web.UI.Page, IRequiresSessionState 
    {
		/// <summary>
		/// Header labels filled from the first catalog row on first load; they stay as declared if
		/// the lookup returns nothing.
		/// </summary>
		protected System.Web.UI.WebControls.Label Subject;
		protected System.Web.UI.WebControls.Label Author;
		protected System.Web.UI.WebControls.Label Tag;
		protected System.Web.UI.WebControls.Label Mj;
		protected System.Web.UI.WebControls.Label Emergency;
		protected System.Web.UI.WebControls.DataGrid pTgrid;
		protected System.Web.UI.WebControls.Label MailType;
		protected System.Web.UI.HtmlControls.HtmlInputButton button5;
		/// <summary>
		/// Hidden fields and ReceiveMpNum hold the raw values of the highlighted recipient row,
		/// copied before its cells are wrapped in markup.
		/// </summary>
		protected System.Web.UI.HtmlControls.HtmlInputHidden Process;
		protected System.Web.UI.WebControls.TextBox Tracecaption;
		protected System.Web.UI.WebControls.TextBox ReceiveMpNum;
		protected System.Web.UI.HtmlControls.HtmlInputHidden curProcessor;
		protected System.Web.UI.HtmlControls.HtmlForm Form1;
		/// <summary>
		/// Connection shared by Page_Load and the Ajax methods; each of them replaces it with a
		/// fresh one from a new ClsPub and closes it itself.
		/// </summary>
		private SqlConnection dbcon = null;
		private ClsPub clpub = null;
		protected System.Web.UI.WebControls.Label Function;
		protected System.Web.UI.WebControls.Label receiveTime;
		protected System.Web.UI.WebControls.Label Agingdemand;
		/// <summary>
		/// Set from the query string only on the first load; on postbacks they keep their defaults,
		/// so the Ajax methods take these values as parameters instead.
		/// </summary>
		protected long cid;
		protected long mid;
		protected int seq;
		protected short bid;

        private void Page_Load(object sender, System.EventArgs e)
        {
            // Registered on every request, postbacks included, so that client script can call the
            // methods marked with AjaxMethod.
            Ajax.Utility.RegisterTypeForAjax(typeof(ProcessMail_ProcessTrace));
            if (!this.Page.IsPostBack)
            {
                try
                {
                    // A missing key converts to 0, while a non-numeric value throws; the empty
                    // catch then leaves the page filled only as far as it got.
                    cid = Convert.ToInt64(Request.QueryString["CID"]);
                    seq = Convert.ToInt32(Request.QueryString["SEQUENCE"]);
                    bid = Convert.ToInt16(Request.QueryString["BatchID"]);
                    mid = Convert.ToInt64(Request.QueryString["MailID"]);
                    DataTable dt = null;
                    this.clpub = new ClsPub();
                    // One connection serves the catalog, trace and recipient lookups and is closed
                    // in the finally block.
                    this.dbcon = this.clpub.cnQuatatix;
                    Cls_GetCatalog clscatalog = new Cls_GetCatalog();
                    clscatalog.CID = cid;
                    dt = clscatalog.GetCatalog(ref dbcon);
                    if (dt != null)
                    {
                        if (dt.Rows.Count > 0)
                        {
                            // Only the first row is used, and TrimNullEmpty turns null values into
                            // an empty string.
                            this.Subject.Text = clpub.TrimNullEmpty(dt.Rows[0]["Subject"], "").ToString();
                            this.Author.Text = clpub.TrimNullEmpty(dt.Rows[0]["Author"], "").ToString();
                            this.Tag.Text = clpub.TrimNullEmpty(dt.Rows[0]["Tag"], "").ToString();
                            this.Mj.Text = clpub.TrimNullEmpty(dt.Rows[0]["Mj"], "").ToString();
                            this.Emergency.Text = clpub.TrimNullEmpty(dt.Rows[0]["Emergency"], "").ToString();
                        }
                    }

                    #region Process Tace DataBind
                    DataTable dtb = null;
                    DataRow dr = null;
                    Cls_GetProcessTrace clsProTrace = new Cls_GetProcessTrace();
                    clsProTrace.CID = cid;
                    clsProTrace.Batch = bid;
                    // A fresh table is built rather than binding the lookup result, so that text
                    // can be encoded and the numeric Mode replaced by a label.
                    dtb = new DataTable();
                    dtb.Columns.Add(new DataColumn("Process", typeof(string)));
                    dtb.Columns.Add(new DataColumn("CNameR", typeof(string)));
                    dtb.Columns.Add(new DataColumn("CNameT", typeof(string)));
                    dtb.Columns.Add(new DataColumn("Mode", typeof(string)));
                    dtb.Columns.Add(new DataColumn("SMSPhone", typeof(string)));
                    dtb.Columns.Add(new DataColumn("PSDate", typeof(DateTime)));
                    dtb.Columns.Add(new DataColumn("Description", typeof(string)));
                    dt = clsProTrace.GetProcessTrace(ref dbcon);
                    if (dt != null)
                    {
                        foreach (DataRow drr in dt.Rows)
                        {
                            dr = dtb.NewRow();
                            // Values are encoded before they reach the grid, because Description
                            // is later placed inside an anchor tag and its title attribute.
                            dr["Process"] = HttpUtility.HtmlEncode(drr["Process"].ToString());
                            dr["CNameR"] = HttpUtility.HtmlEncode(drr["CNameR"].ToString());
                            dr["CNameT"] = HttpUtility.HtmlEncode(drr["CNameT"].ToString());
                            // Modes 1 to 3 map to the labels written by the SMS, print and phone
                            // actions; any other value, such as the 4 that PromptInfo writes,
                            // leaves the cell empty.
                            int tmode = Convert.ToInt16(drr["Mode"]);
                            if (tmode == 1)
                            {
                                dr["Mode"] = "短信督办";
                            }
                            else if (tmode == 2)
                            {
                                dr["Mode"] = "打印督办";
                            }
                            else if (tmode == 3)
                            {
                                dr["Mode"] = "电话督办";
                            }
                            dr["SMSPhone"] = HttpUtility.HtmlEncode(drr["SMSPhone"].ToString());
                            dr["PSDate"] = drr["PSDate"];
                            string description = HttpUtility.HtmlEncode(drr["Description"].ToString());
                            // The encoded text appears both as the link text and as its title, so
                            // it also shows as a tooltip.
                            dr["Description"] = "<a title=\"" + description + "\">" + description + "</a>";
                            dtb.Rows.Add(dr);
                        }
                    }
                    // Binding runs even when the trace lookup returned null, which gives an empty
                    // grid.
                    this.pTgrid.DataSource = dtb.DefaultView;
                    this.pTgrid.DataBind();
                    #endregion
                    #region mail destroy
                    Cls_GetMailTo clsmail = new Cls_GetMailTo();
                    clsmail.Batch = bid;
                    clsmail.CID = cid;
                    dt = clsmail.GetMailTo(ref dbcon);
                    if (dt != null)
                    {
                        // Remark is filled only for the highlighted row; the others leave it
                        // empty.
                        dtb = new DataTable();
                        dtb.Columns.Add(new DataColumn("MailID", typeof(int)));
                        dtb.Columns.Add(new DataColumn("MailType", typeof(byte)));
                        dtb.Columns.Add(new DataColumn("Sequence", typeof(string)));
                        dtb.Columns.Add(new DataColumn("SmsType", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Process", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Receiver", typeof(string)));
                        dtb.Columns.Add(new DataColumn("MailToTime", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Re_Time", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Days", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Mphone", typeof(string)));
                        dtb.Columns.Add(new DataColumn("Remark", typeof(string)));
                        dtb.Columns.Add(new DataColumn("IsAnswer", typeof(string)));
                        foreach (DataRow drr in dt.Rows)
                        {
                            dr = dtb.NewRow();
                            dr["MailID"] = Convert.ToInt32(drr["MailID"]);
                            dr["Sequence"] = drr["Sequence"].ToString();
                            // The numeric SmS and IsAnswer codes are turned into display labels by
                            // CalculateSmsType and CalculateAnswer.
                            dr["SmsType"] = CalculateSmsType(drr["SmS"]);
                            dr["Process"] = drr["Process"];
                            dr["Receiver"] = drr["Receiver"];
                            dr["MailType"] = drr["MailType"];
                            dr["MailToTime"] = drr["MailToTime"];
                            dr["IsAnswer"] = CalculateAnswer(drr["IsAnswer"]);
                            dr["Re_Time"] = drr["Re_Time"];
                            dr["Mphone"] = drr["Mphone"];
                            // Days is kept as a string so it can be wrapped in markup later;
                            // CalculateOverTime converts it back to a number.
                            dr["Days"] = drr["Days"].ToString();

                            dtb.Rows.Add(dr);
                        }
                        if (dtb != null)
                        {
                            // mid is a long, so the filter is a plain numeric comparison; with no
                            // MailID in the query it is 0, and only a row with MailID 0 would
                            // match. Only the first match is used.
                            DataRow[] drs = dtb.Select("MailID = " + this.mid);
                            if (drs.Length > 0)
                            {
                                this.ReceiveMpNum.Text = clpub.TrimNullEmpty(drs[0]["Mphone"], "").ToString();
                                this.curProcessor.Value = clpub.TrimNullEmpty(drs[0]["Receiver"], "").ToString();
                                this.Process.Value = clpub.TrimNullEmpty(drs[0]["Process"], "").ToString();
                                // Recipients of type mt_ordered get the sequential label, and
                                // every other type gets the simultaneous one.
                                this.MailType.Text = Convert.ToInt16(drs[0]["MailType"]) == (short)MailTypes.mt_ordered ? "(顺序发送)" : "(同时发送)";
                                // Remark must be computed before MailToTime and Days are wrapped
                                // in markup, because CalculateOverTime converts those cells to a
                                // date and a number and the wrapped strings would not convert.
                                drs[0].BeginEdit();
                                drs[0]["Sequence"] = "<font color='#FF6600'><strong>" + drs[0]["Sequence"].ToString() + "</strong></font>";
                                drs[0]["Process"] = "<font color='#FF6600'><strong>" + drs[0]["Process"].ToString() + "</strong></font>";
                                drs[0]["SmsType"] = "<font color='#FF6600'><strong>" + drs[0]["SmsType"].ToString() + "</strong></font>";
                                drs[0]["Receiver"] = "<font color='#FF6600'><strong>" + drs[0]["Receiver"].ToString() + "</strong></font>";
                                drs[0]["IsAnswer"] = "<font color='#FF6600'><strong>" + drs[0]["IsAnswer"].ToString() + "</strong></font>";
                                drs[0]["Remark"] = "<font color='#FF6600'><strong>" + CalculateOverTime(drs[0]["MailToTime"], drs[0]["Days"]) + "</strong></font>";
                                drs[0]["MailToTime"] = "<font color='#FF6600'><strong>" + drs[0]["MailToTime"].ToString() + "</strong></font>";
                                drs[0]["Re_Time"] = "<font color='#FF6600'><strong>" + drs[0]["Re_Time"].ToString() + "</strong></font>";
                                drs[0]["Days"] = "<font color='#FF6600'><strong>" + drs[0]["Days"].ToString() + "</strong></font>";
                                drs[0].EndEdit();
                                // Commits the edits so that the row ends in the Unchanged state.
                                drs[0].AcceptChanges();
                            }
                        }
                    }
                    #endregion
                    // Prefills the message box with a fixed prompt and the subject; the subject
                    // part is empty if the catalog lookup found nothing.
                    Tracecaption.Text = "请尽快处理：" + Subject.Text + "";
                }
                catch { }
                finally
                {
                    // Runs whether or not an exception occurred; dbcon is null only if the failure
                    // came before the connection was taken.
                    if (dbcon != null)
                    {
                        dbcon.Close();
                    }
                }
            }
        }

        #region Web 窗体设计器生成的代码
        /// <summary>
        /// Handlers are attached before base.OnInit, so Page_Load is already subscribed when the
        /// Load event fires.
        /// </summary>
        override protected void OnInit(EventArgs e)
        {
            //
            // CODEGEN: 该调用是 ASP.NET Web 窗体设计器所必需的。
            //
            InitializeComponent();
            base.OnInit(e);
        }

        /// <summary>
        /// 设计器支持所需的方法 - 不要使用代码编辑器修改
        /// 此方法的内容。
        /// </summary>
        private void InitializeComponent()
        {
			button5.ServerClick += new System.EventHandler(button5_ServerClick);
			this.Load += new System.EventHandler(this.Page_Load);

		}
        #endregion

        #region ajax function
        /// <summary>
        /// Records an SMS-mode trace (Mode 1, the mode Page_Load labels as SMS supervision). All
        /// three dates get the current time and the sender name comes from ClsPub.curCName. The
        /// method returns true when AddProcessTrace gives back a table and false when it gives null
        /// or throws; the connection is closed in both cases before the return.
        /// </summary>
        [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
        public bool Button1_ServerClick(string CNameR, string SMSPhone, string Description, string process, long cid, int seq, short bid, long mid)
        {

            try
            {
                // Uses a new connection for each call and does not reuse the one opened by
                // Page_Load.
                this.clpub = new ClsPub();
                this.dbcon = this.clpub.cnQuatatix;
                Cls_AddProcessTrace clsProcess = new Cls_AddProcessTrace();
                clsProcess.MailID = mid;
                clsProcess.CID = cid;
                clsProcess.Batch = bid;
                clsProcess.Sequence = seq;
                clsProcess.Mode = (short)1;
                clsProcess.Process = process;
                clsProcess.PSDate = DateTime.Now;
                clsProcess.PSDate1 = DateTime.Now;
                clsProcess.PSDate2 = DateTime.Now;
                clsProcess.CNameR = CNameR;
                clsProcess.CNameT = ClsPub.curCName;
                clsProcess.SMSPhone = SMSPhone;
                clsProcess.Description = Description;
                DataTable dt = clsProcess.AddProcessTrace(ref dbcon);
                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                if (dt != null)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                return false;
            }
        }

        /// <summary>
        /// Counts whole elapsed hours since the send time as Days times 24 plus Hours, dropping
        /// minutes, and compares them with the second value taken as hours. For example, a send
        /// 50h30m ago gives Days 2, Hours 2 and so 50 hours; with a limit of 48 it returns the
        /// overdue label with 2. At or under the limit it returns an empty string.
        /// </summary>
        private string CalculateOverTime(object mailTotime, object oday)
        {
            string str = "";
            DateTime dtSend = Convert.ToDateTime(mailTotime);
            DateTime dtCurrent = DateTime.Now;
            TimeSpan ts = dtCurrent.Subtract(dtSend);
            int days = ts.Days;
            int spHours = days * 24 + ts.Hours;
            int approvetime = Convert.ToInt16(oday);
            if (spHours > approvetime)
            {
                str = "已过期" + (spHours - approvetime) + "小时";
            }
            return str;
        }

        /// <summary>
        /// Maps each Cls_IsAnswer code to a label; there is no default, so an unknown code gives an
        /// empty string.
        /// </summary>
        private string CalculateAnswer(object isAnswer)
        {
            string str = "";
            switch (Convert.ToInt16(isAnswer))
            {
                case (short)Cls_IsAnswer.IA_NOTUSED:
                    str = "可不批注";
                    break;
                case (short)Cls_IsAnswer.IA_NORMAL:
                    str = "等待批注";
                    break;
                case (short)Cls_IsAnswer.IA_OVERTIME:
                    str = "过期提示";
                    break;
                case (short)Cls_IsAnswer.IA_EVERYDAY:
                    str = "每天提示";
                    break;
                case (short)Cls_IsAnswer.IA_CANCEL:
                    str = "过期取消";
                    break;
            }
            return str;
        }


        /// <summary>
        /// The default branch returns the same label as st_notuse, so unknown codes look like "not
        /// used".
        /// </summary>
        private string CalculateSmsType(object smstype)
        {
            string str = "";
            switch (Convert.ToInt16(smstype))
            {
                case (short)SmsType.st_notuse:
                    str = "无";
                    break;
                case (short)SmsType.st_notice:
                    str = "提示";
                    break;
                case (short)SmsType.st_reply:
                    str = "回复";
                    break;
                case (short)SmsType.st_noticed:
                    str = "已提示";
                    break;
                case (short)SmsType.st_replied:
                    str = "已发送";
                    break;
                default:
                    str = "无";
                    break;
            }
            return str;
        }

        /// <summary>
        /// 电话督办
        /// </summary>
        [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
        public bool Button2_ServerClick(string CNameR, string SMSPhone, string Description, string process, long cid, int seq, short bid, long mid)
        {

            try
            {
                this.clpub = new ClsPub();
                this.dbcon = this.clpub.cnQuatatix;
                Cls_AddProcessTrace clsProcess = new Cls_AddProcessTrace();
                clsProcess.MailID = mid;
                clsProcess.CID = cid;
                clsProcess.Batch = bid;
                clsProcess.Sequence = seq;
                // Mode 3 is the value Page_Load shows as phone supervision; apart from that, this
                // method works the same way as Button1_ServerClick.
                clsProcess.Mode = (short)3;
                clsProcess.Process = process;
                clsProcess.PSDate = DateTime.Now;
                clsProcess.PSDate1 = DateTime.Now;
                clsProcess.PSDate2 = DateTime.Now;
                clsProcess.CNameR = CNameR;
                clsProcess.CNameT = ClsPub.curCName;
                clsProcess.SMSPhone = SMSPhone;
                clsProcess.Description = Description;
                DataTable dt = clsProcess.AddProcessTrace(ref dbcon);
                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                if (dt != null)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                return false;
            }
        }
        /// <summary>
        /// Writes a Mode 4 trace and then adds a prompt record through Cls_PromptInfo. The return
        /// value depends only on the trace insert, but an exception from the prompt insert still
        /// makes it return false, even though the trace was already written.
        /// </summary>
        [Ajax.AjaxMethod(Ajax.HttpSessionStateRequirement.ReadWrite)]
        public bool PromptInfo(string CNameR, string SMSPhone, string Description, string process, long cid, int seq, short bid, long mid)
        {
            try
            {
                this.clpub = new ClsPub();
                this.dbcon = this.clpub.cnQuatatix;
                Cls_AddProcessTrace clsProcess = new Cls_AddProcessTrace();
                clsProcess.MailID = mid;
                clsProcess.CID = cid;
                clsProcess.Batch = bid;
                clsProcess.Sequence = seq;
                clsProcess.Mode = (short)4;
                clsProcess.Process = process;
                clsProcess.PSDate = DateTime.Now;
                clsProcess.PSDate1 = DateTime.Now;
                clsProcess.PSDate2 = DateTime.Now;
                clsProcess.CNameR = CNameR;
                clsProcess.CNameT = ClsPub.curCName;
                clsProcess.SMSPhone = SMSPhone;
                clsProcess.Description = Description;
                DataTable dt = clsProcess.AddProcessTrace(ref dbcon);
                //短信督办
                Cls_PromptInfo Pinfo = new Cls_PromptInfo();
                // Operator ID and password come from the current user through UserFunction.
                UserFunction uf = new UserFunction();
                Pinfo.Action = "ADD";
                Pinfo.CID = cid;
                Pinfo.OperUID = uf.UserUID;
                Pinfo.OperationUid = uf.UserUID;
                Pinfo.Password = uf.UserPsw;
                Pinfo.Promint2 = 1;
                Pinfo.PromCHR2 = SMSPhone;
                // The target user ID is looked up from the receiver name passed in by the client.
                Pinfo.AdminUID = uf.CTo_UID(CNameR);
                Pinfo.Decription = Description;
                // The prompt window runs from ten minutes before now to ten days after.
                Pinfo.StartTime = DateTime.Now.AddMinutes(-10);
                Pinfo.EndTime = DateTime.Now.AddDays(10);
                Pinfo.Promint1 = 9;
                // The result of this call is not checked.
                Pinfo.PromptInfo(ref dbcon);//插入督办


                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                if (dt != null)
                {
                    return true;
                }
                else
                {
                    return false;
                }
            }
            catch
            {
                if (this.dbcon != null)
                {
                    this.dbcon.Close();
                }
                return false;
            }
        }
        #endregion

        /// <summary>
        /// Reads CID as a 32-bit value, unlike the 64-bit cid used in Page_Load.
        /// </summary>
        private void button5_ServerClick(object sender, System.EventArgs e)
        {
            this.clpub = new ClsPub();
            MailBase mb = new MailBase();
            int CID = Convert.ToInt32(Request.QueryString["CID"]);
            short BatchID = Convert.ToInt16(Request.QueryString["BatchID"]);
            DataTable dt = mb.GetMailTo(CID, BatchID);
            for (short i = 0; i < dt.Rows.Count; i++)
            {
                short ProcessState = Convert.ToInt16(dt.Rows[i]["ProcessState"]);
                // Only recipients in the processing or already-processed state become processed;
                // every other state is left as it is.
                if (ProcessState == (short)MailState.ms_processing || ProcessState == (short)MailState.ms_already_process)
                {
                    mb.UpdateProcessState(CID, BatchID, Convert.ToInt16(dt.Rows[i]["Sequence"]), (short)MailState.ms_processed);
                }
            }

            // 关闭窗口的刷新操作
            Response.Write("<script>try{"
                + "var type=window.parent.opener.document.all(\"AddFlag\").getAttribute(\"ptype\");\n"
                + "if(type!=\"fl\"){window.parent.opener.document.all(\"AddFlag\").value=2;\n"
                + "window.parent.opener.document.forms[0].submit();}\n"
                + "}catch(e){parent.window.close();}parent.window.close();</script>");
            // Ends the response so that only the script is sent and the normal page output does
            // not follow it.
            Response.End();
        }
    }
