// Stand-in for Outlook (a COM host that can't run here), called members only. The mailbox is a
// folder on disk whose root the OUTLOOK_MAILBOX environment variable names: Inbox and its
// subfolders hold .eml messages; MailItem.Send writes the message to "Sent Items" and Display
// writes it to "Drafts". MimeKit reads and writes the .eml files.
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Runtime.InteropServices;
using MimeKit;

namespace Microsoft.Office.Interop.Outlook
{
    /// <summary>
    /// Maps the Outlook object model onto MimeKit: folder objects wrap directory paths, Items loads
    /// a MailItem from an .eml file only when it is asked for, and a MailItem built in code becomes
    /// a MIME message only when Send or Display runs.
    /// </summary>
    public enum OlDefaultFolders { olFolderDeletedItems = 3, olFolderOutbox = 4, olFolderSentMail = 5, olFolderInbox = 6, olFolderDrafts = 16 }
    public enum OlItemType { olMailItem = 0 }
    public enum OlBodyFormat { olFormatUnspecified = 0, olFormatPlain = 1, olFormatHTML = 2 }
    public enum OlImportance { olImportanceLow = 0, olImportanceNormal = 1, olImportanceHigh = 2 }

    [ComVisible(true), ProgId("Outlook.Application")]
    public class Application
    {
        internal static string Root => Environment.GetEnvironmentVariable("OUTLOOK_MAILBOX") ?? "Mailbox";
        /// <summary>
        /// The namespace type argument is ignored here, where Outlook accepts only "MAPI".
        /// </summary>
        public NameSpace GetNamespace(string type) => new NameSpace();
        public object CreateItem(OlItemType itemType) => new MailItem();
    }

    public class NameSpace
    {
        public MAPIFolder GetDefaultFolder(OlDefaultFolders folder) =>
            new MAPIFolder(Path.Combine(Application.Root, folder == OlDefaultFolders.olFolderInbox ? "Inbox" : folder.ToString()));
        public Recipient CreateRecipient(string name) => new Recipient(name);
    }

    public class MAPIFolder
    {
        readonly string path;
        internal MAPIFolder(string path) { this.path = path; }
        public Folders Folders => new Folders(path);
        public Items Items => new Items(Directory.GetFiles(path, "*.eml").OrderBy(f => f, StringComparer.Ordinal).ToList());
    }

    public class Folders
    {
        readonly string path;
        internal Folders(string path) { this.path = path; }
        [System.Runtime.CompilerServices.IndexerName("Item")]
        public MAPIFolder this[object name] =>
            Directory.Exists(Path.Combine(path, name.ToString())) ? new MAPIFolder(Path.Combine(path, name.ToString()))
            : throw new COMException("The attempted operation failed. An object could not be found.");
    }

    public class Items
    {
        readonly List<string> files;
        internal Items(List<string> files) { this.files = files; }
        public int Count => files.Count;
        public object Item(object index) => new MailItem(MimeMessage.Load(files[Convert.ToInt32(index) - 1]));
    }

    public class Recipient
    {
        /// <summary>
        /// Address is the given name with no resolving, unlike Outlook, which resolves a recipient
        /// against the address book.
        /// </summary>
        internal Recipient(string name) { Name = name; Address = name; }
        public string Name { get; }
        public string Address { get; }
    }

    public class Recipients
    {
        internal readonly List<Recipient> list = new List<Recipient>();
        public Recipient Add(string name) { var r = new Recipient(name); list.Add(r); return r; }
        public int Count => list.Count;
    }

    public class Attachment
    {
        readonly MimeEntity entity;
        internal Attachment(MimeEntity entity) { this.entity = entity; }
        public string FileName => entity.ContentDisposition?.FileName ?? entity.ContentType.Name;
        public void SaveAsFile(string path)
        {
            using (var stream = File.Create(path)) ((MimePart)entity).Content.DecodeTo(stream);
        }
    }

    public class Attachments
    {
        internal readonly List<MimeEntity> list = new List<MimeEntity>();
        public int Count => list.Count;
        public Attachment Item(object index) => new Attachment(list[Convert.ToInt32(index) - 1]);
        /// <summary>
        /// The type, position and display name arguments are ignored, whereas Outlook uses
        /// displayName as the shown name of the attachment.
        /// </summary>
        public Attachment Add(object source, object type = null, object position = null, object displayName = null)
        {
            var part = new MimePart(MimeTypes.GetMimeType(source.ToString()))
            {
                Content = new MimeContent(new MemoryStream(File.ReadAllBytes(source.ToString()))),
                ContentDisposition = new ContentDisposition(ContentDisposition.Attachment),
                ContentTransferEncoding = ContentEncoding.Base64,
                FileName = Path.GetFileName(source.ToString()),
            };
            list.Add(part);
            return new Attachment(part);
        }
    }

    public class _MailItem
    {
        public _MailItem() { }
        internal _MailItem(MimeMessage message)
        {
            var sender = message.From.Mailboxes.FirstOrDefault();
            Sender = new Recipient(sender?.Name ?? sender?.Address ?? "");
            Subject = message.Subject;
            Body = message.TextBody ?? message.HtmlBody;
            CreationTime = message.Date.LocalDateTime;
            Attachments.list.AddRange(message.Attachments);
        }

        public Recipient Sender { get; }
        public DateTime CreationTime { get; } = DateTime.Now;
        public string Subject { get; set; }
        public string Body { get; set; }
        public string CC { get; set; }
        public OlBodyFormat BodyFormat { get; set; }
        public OlImportance Importance { get; set; } = OlImportance.olImportanceNormal;
        public Attachments Attachments { get; } = new Attachments();
        readonly Recipients recipients = new Recipients();
        public Recipients Recipients() => recipients;

        public void Send() => Save("Sent Items");
        public void Display(object modal = null) => Save("Drafts");

        void Save(string folder)
        {
            var message = new MimeMessage();
            // Every message gets the fixed sender outlook@localhost instead of the account of the
            // Outlook profile.
            message.From.Add(MailboxAddress.Parse("outlook@localhost"));
            foreach (var r in recipients.list) message.To.Add(MailboxAddress.Parse(r.Address));
            foreach (var cc in (CC ?? "").Split(new[] { ';', ',' }, StringSplitOptions.RemoveEmptyEntries)) message.Cc.Add(MailboxAddress.Parse(cc.Trim()));
            message.Subject = Subject ?? "";
            if (Importance == OlImportance.olImportanceHigh) message.Importance = MessageImportance.High;
            var builder = new BodyBuilder();
            if (BodyFormat == OlBodyFormat.olFormatHTML) builder.HtmlBody = Body ?? ""; else builder.TextBody = Body ?? "";
            foreach (var a in Attachments.list) builder.Attachments.Add(a);
            message.Body = builder.ToMessageBody();
            var dir = Path.Combine(Application.Root, folder);
            Directory.CreateDirectory(dir);
            message.WriteTo(Path.Combine(dir, DateTime.Now.ToString("yyyyMMddHHmmssfff") + "-" + Guid.NewGuid().ToString("N").Substring(0, 8) + ".eml"));
        }
    }

    public class MailItem : _MailItem
    {
        public MailItem() { }
        internal MailItem(MimeMessage message) : base(message) { }
    }
}
