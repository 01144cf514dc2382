// Stand-in for Outlook (ProgId "Outlook.Application"), for what LORVAVEX.EVRERA's CLS_Email.SendEmailByOutlook
// does through the interop types of its Outlook.vb: CreateItem(olMailItem), the mail item's Subject, HTMLBody,
// To, CC (";"-separated), Attachments.Add(file, , , displayName) and Send(). Without COM, the Application of
// Outlook.vb reaches this class through Visual Basic's CreateObject, which finds it by its ProgId.
// Send() delivers as Outlook's account would: to the SMTP server in OUTLOOK_SMTP ("host:port"), from the address
// in OUTLOOK_ACCOUNT; with no OUTLOOK_SMTP it writes the message (.eml) to the folder OUTLOOK_OUTBOX
// (default <temp>/Outlook).
using System;
using System.Collections;
using System.Collections.Generic;
using System.IO;
using System.Net.Mail;
using System.Runtime.InteropServices;
using Microsoft.Office.Interop.Outlook;

namespace OutlookStub
{
    [ProgId("Outlook.Application")]
    public class Application
    {
        public object CreateItem(OlItemType ItemType)
        {
            if (ItemType != OlItemType.olMailItem) throw new NotSupportedException($"Outlook stand-in: only olMailItem, not {ItemType}.");
            return new MailItem();
        }
    }

    public class MailItem : _MailItem
    {
        private readonly MailAttachments _attachments = new MailAttachments();
        public Attachments Attachments => _attachments;
        public string Subject { get; set; }
        public string CC { get; set; }
        public string HTMLBody { get; set; }
        public string To { get; set; }

        public void Send()
        {
            string account = Environment.GetEnvironmentVariable("OUTLOOK_ACCOUNT") ?? $"{Environment.UserName}@localhost";
            using (var message = new MailMessage { From = new MailAddress(account), Subject = Subject, Body = HTMLBody, IsBodyHtml = true })
            {
                foreach (string a in (To ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)) message.To.Add(a.Trim());
                foreach (string a in (CC ?? "").Split(new[] { ';' }, StringSplitOptions.RemoveEmptyEntries)) message.CC.Add(a.Trim());
                foreach (MailAttachment a in _attachments)
                    message.Attachments.Add(new System.Net.Mail.Attachment(a.Source) { Name = a.DisplayName + Path.GetExtension(a.Source) });
                var smtp = new SmtpClient();
                string server = Environment.GetEnvironmentVariable("OUTLOOK_SMTP");
                if (!string.IsNullOrEmpty(server))
                {
                    smtp.Host = server.Split(':')[0];
                    smtp.Port = server.Contains(":") ? int.Parse(server.Split(':')[1]) : 25;
                }
                else
                {
                    smtp.DeliveryMethod = SmtpDeliveryMethod.SpecifiedPickupDirectory;
                    smtp.PickupDirectoryLocation = Environment.GetEnvironmentVariable("OUTLOOK_OUTBOX") ?? Path.Combine(Path.GetTempPath(), "Outlook");
                    Directory.CreateDirectory(smtp.PickupDirectoryLocation);
                }
                smtp.Send(message);
            }
        }
    }

    public class MailAttachment : Microsoft.Office.Interop.Outlook.Attachment
    {
        public string Source, DisplayName;
    }

    public class MailAttachments : Attachments
    {
        private readonly List<MailAttachment> _items = new List<MailAttachment>();

        /// <summary>1-based, as Outlook's collections.</summary>
        public Microsoft.Office.Interop.Outlook.Attachment this[object Index] => _items[Convert.ToInt32(Index) - 1];

        public Microsoft.Office.Interop.Outlook.Attachment Add(object Source, object Type, object Position, object DisplayName)
        {
            string file = Convert.ToString(Source);
            if (!File.Exists(file)) throw new FileNotFoundException("Outlook stand-in: cannot attach a missing file.", file);
            var a = new MailAttachment { Source = file, DisplayName = DisplayName is string s && s != "" ? s : Path.GetFileName(file) };
            _items.Add(a);
            return a;
        }

        public IEnumerator GetEnumerator() => _items.GetEnumerator();
    }
}
