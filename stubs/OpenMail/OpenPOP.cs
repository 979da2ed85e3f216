// Stand-in for OpenPOP (not served): the POPClient, Message and Attachment members that 185 mailbox and 343 ReadMail
// call; POPClient hands the work to MailKit's Pop3Client, Message and Attachment read MimeKit's parse.
using System;
using System.Collections;
using System.IO;
using System.Linq;
using MimeKit;

namespace OpenPOP.POP3
{
    public class POPClient
    {
        readonly MailKit.Net.Pop3.Pop3Client client = new MailKit.Net.Pop3.Pop3Client();
        public int ReceiveContentSleepInterval, WaitForResponseInterval;
        public int SendTimeOut { get { return client.Timeout; } set { client.Timeout = value; } }
        public int ReceiveTimeOut { get { return client.Timeout; } set { client.Timeout = value; } }

        public void Connect(string host, int port) { client.Connect(host, port, MailKit.Security.SecureSocketOptions.None); }
        public void Authenticate(string user, string password) { client.Authenticate(user, password); }
        public void Disconnect() { client.Disconnect(true); }
        /// <summary>The messages' unique IDs (UIDL), in message order.</summary>
        public ArrayList GetMessageUIDs() { return new ArrayList(client.GetMessageUids().ToArray()); }
        /// <summary>Message number <paramref name="number"/> (counted from 1), its headers only.</summary>
        public MIMEParser.Message GetMessageHeader(int number) { return new MIMEParser.Message(client.GetMessage(number - 1)); }
        public MIMEParser.Message GetMessage(int number, bool onlyHeader) { return new MIMEParser.Message(client.GetMessage(number - 1)); }
        public void DeleteMessage(int number) { client.DeleteMessage(number - 1); }
    }
}

namespace OpenPOP.MIMEParser
{
    public class Message
    {
        readonly MimeMessage mime;
        public Message(MimeMessage mime) { this.mime = mime; }
        public string Subject { get { return mime.Subject ?? ""; } }
        public string From { get { var m = mime.From.Mailboxes.FirstOrDefault(); return m == null ? "" : (m.Name ?? ""); } }
        public string FromEmail { get { var m = mime.From.Mailboxes.FirstOrDefault(); return m == null ? "" : m.Address; } }
        public string Date { get { return mime.Date.LocalDateTime.ToString("yyyy-MM-dd HH:mm:ss"); } }
        public string ContentType { get { return mime.Body == null ? "text/plain" : mime.Body.ContentType.MimeType; } }
        public string[] TO { get { return mime.To.Mailboxes.Select(m => m.Address).ToArray(); } }
        public string[] CC { get { return mime.Cc.Mailboxes.Select(m => m.Address).ToArray(); } }
        public string[] BCC { get { return mime.Bcc.Mailboxes.Select(m => m.Address).ToArray(); } }
        /// <summary>The bodies, the plain text first and the HTML last where it has one.</summary>
        public ArrayList MessageBody
        {
            get
            {
                var l = new ArrayList();
                if (mime.TextBody != null) l.Add(mime.TextBody);
                if (mime.HtmlBody != null) l.Add(mime.HtmlBody);
                if (l.Count == 0) l.Add("");
                return l;
            }
        }
        public ArrayList Attachments { get { return new ArrayList(mime.Attachments.Select(a => new Attachment(a)).ToArray()); } }
        public int AttachmentCount { get { return mime.Attachments.Count(); } }
    }

    public class Attachment
    {
        readonly MimeEntity entity;
        public Attachment(MimeEntity entity) { this.entity = entity; }
        public bool NotAttachment { get { return false; } }
        public bool InBytes { get { return false; } }
        public byte[] RawBytes { get { return DecodedAttachment; } }
        public byte[] DecodedAttachment
        {
            get
            {
                var s = new MemoryStream();
                if (entity is MimePart p) p.Content.DecodeTo(s); else if (entity is MessagePart m) m.Message.WriteTo(s);
                return s.ToArray();
            }
        }
        public string RawAttachment { get { return System.Text.Encoding.Default.GetString(DecodedAttachment); } }
        public string ContentType { get { return entity.ContentType.MimeType; } }
        public string ContentFileName { get { return (entity as MimePart)?.FileName ?? entity.ContentType.Name ?? ""; } }
        public string ContentDescription { get { return entity.Headers[HeaderId.ContentDescription] ?? ""; } }
        public string ContentID { get { return entity.ContentId ?? ""; } }
    }
}
