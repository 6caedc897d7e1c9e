// A stand-in for Outlook (a host program that is not here): Outlook.Application and the mail item, attachments and
// compose window that "Send In Outlook" (006_AlveZa LogForm) uses, built on the interop types embedded in 006.
using System;
using System.Collections;
using System.Collections.Generic;
using System.Drawing;
using System.IO;
using System.Linq;
using System.Windows.Forms;
using Interop = Microsoft.Office.Interop.Outlook;

namespace Outlook
{
    public class Application : Interop.Application
    {
        public object CreateItem(Interop.OlItemType ItemType)
        {
            if (ItemType != Interop.OlItemType.olMailItem)
                throw new ArgumentException("Only mail items can be created.", nameof(ItemType));
            return new MailItem();
        }
    }

    public class MailItem : Interop._MailItem
    {
        private readonly Attachments attachments = new Attachments();

        public string Subject { get; set; }
        public string Body { get; set; }
        public Interop.OlBodyFormat BodyFormat { get; set; } = Interop.OlBodyFormat.olFormatPlain;
        public Interop.Attachments Attachments => attachments;

        /// <summary>
        /// Shows the mail in a compose window, modal when Modal is true.
        /// </summary>
        public void Display(object Modal)
        {
            var window = new Form { Text = Subject + " - Message", ClientSize = new Size(520, 360) };
            var body = new TextBox { Name = "txtBody", Multiline = true, ReadOnly = true, ScrollBars = ScrollBars.Vertical, Dock = DockStyle.Fill, Text = Body };
            var attached = new Label { Name = "lblAttached", Dock = DockStyle.Top, Height = 40,
                Text = "Attached: " + string.Join("; ", attachments.Items.Select(a => a.FileName + " (" + a.Size + " bytes)")) };
            var subject = new Label { Name = "lblSubject", Dock = DockStyle.Top, Height = 24, Text = "Subject: " + Subject };
            window.Controls.Add(body);
            window.Controls.Add(attached);
            window.Controls.Add(subject);
            if (Modal is bool modal && modal) window.ShowDialog(); else window.Show();
        }
    }

    public class Attachments : Interop.Attachments
    {
        internal readonly List<Attachment> Items = new List<Attachment>();

        /// <summary>
        /// Attaches a copy of the file Source names; a missing file throws, as Outlook does.
        /// </summary>
        public Interop.Attachment Add(object Source, object Type, object Position, object DisplayName)
        {
            var path = (string)Source;
            var attachment = new Attachment(Path.GetFileName(path), File.ReadAllBytes(path));
            Items.Add(attachment);
            return attachment;
        }

        public IEnumerator GetEnumerator() => Items.GetEnumerator();
    }

    public class Attachment : Interop.Attachment
    {
        public Attachment(string fileName, byte[] content)
        {
            FileName = fileName;
            Content = content;
        }

        public string FileName { get; }
        public byte[] Content { get; }
        public int Size => Content.Length;
    }
}
