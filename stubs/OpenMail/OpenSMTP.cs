// Stand-in for OpenSMTP.Mail (not served): the message, address, attachment and Smtp members that 288 newmail and
// 187 EMailSend call; Smtp.SendMail hands the message to MailKit's SmtpClient.
using System.Collections.Generic;
using System.IO;
using System.Text;
using MimeKit;

namespace OpenSMTP.Mail
{
    public class EmailAddress
    {
        public string Address, Name;
        public EmailAddress(string address) : this(address, "") { }
        public EmailAddress(string address, string name) { Address = address; Name = name; }
        internal MailboxAddress ToMime() { return new MailboxAddress(Name ?? "", Address); }
    }

    public class Attachment
    {
        public string FileName; public byte[] Content;
        public Attachment(Stream stream, string fileName)
        {
            var m = new MemoryStream(); stream.CopyTo(m); Content = m.ToArray(); FileName = fileName;
        }
    }

    public class MailMessage
    {
        public EmailAddress From;
        public string Subject = "", Body = "", HtmlBody = "", Charset = "utf-8";
        public List<EmailAddress> To = new List<EmailAddress>(), CC = new List<EmailAddress>(), BCC = new List<EmailAddress>();
        public List<Attachment> Attachments = new List<Attachment>();

        internal MimeMessage ToMime()
        {
            var m = new MimeMessage();
            m.From.Add(From.ToMime());
            foreach (var a in To) m.To.Add(a.ToMime());
            foreach (var a in CC) m.Cc.Add(a.ToMime());
            foreach (var a in BCC) m.Bcc.Add(a.ToMime());
            m.Subject = Subject;
            var b = new BodyBuilder { TextBody = Body, HtmlBody = HtmlBody };
            foreach (var a in Attachments) b.Attachments.Add(a.FileName, a.Content);
            m.Body = b.ToMessageBody();
            return m;
        }
    }

    public class Smtp
    {
        public string Host, Username, Password; public int Port;
        public Smtp(string host, int port) { Host = host; Port = port; }

        public void SendMail(MailMessage message)
        {
            using (var c = new MailKit.Net.Smtp.SmtpClient())
            {
                c.Connect(Host, Port, MailKit.Security.SecureSocketOptions.None);
                if (!string.IsNullOrEmpty(Username) && c.Capabilities.HasFlag(MailKit.Net.Smtp.SmtpCapabilities.Authentication))
                    c.Authenticate(Encoding.UTF8, new System.Net.NetworkCredential(Username, Password ?? ""));
                c.Send(message.ToMime());
                c.Disconnect(true);
            }
        }
    }
}
