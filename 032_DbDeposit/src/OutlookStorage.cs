// Stand-in for the Outlook message readers the program uses: OutLookStorage.OutlookStorage (an Outlook .msg
// file: subject, sender, date, recipients, attachments; saved again without its attachments) on the NuGet
// package MsgReader, and OutLookFile.Windows.Forms.OutlookDataObject (the file names and contents of files
// dragged from a mail program: FileGroupDescriptor(W) and FileContents).
using System;
using System.Collections.Generic;
using System.IO;
using System.Text;
using System.Windows.Forms;

namespace OutLookStorage
{
    public class OutlookStorage
    {
        public enum RecipientType
        {
            To,
            CC,
            BCC,
            Unknown,
        }

        public class Recipient
        {
            public RecipientType Type;
            public string DisplayName;
            public string Email;
        }

        public class Attachment
        {
            public string Filename;
            public byte[] Data;
        }

        public class Message
        {
            private readonly MsgReader.Outlook.Storage.Message msg;

            /// <summary>Reads a message from a stream; the stream may be closed afterwards.</summary>
            public Message(Stream stream)
            {
                MemoryStream copy = new MemoryStream();
                if (stream.CanSeek)
                    stream.Position = 0;
                stream.CopyTo(copy);
                copy.Position = 0;
                msg = new MsgReader.Outlook.Storage.Message(copy, FileAccess.ReadWrite, false);
                Subject = msg.Subject ?? "";
                From = msg.Sender == null ? "" : msg.Sender.DisplayName ?? msg.Sender.Email ?? "";
                ReceivedOrSentTime = (msg.ReceivedOn ?? msg.SentOn ?? DateTimeOffset.MinValue).LocalDateTime;
                Recipients = new List<Recipient>();
                foreach (MsgReader.Outlook.Storage.Recipient r in msg.Recipients)
                    Recipients.Add(new Recipient
                    {
                        DisplayName = r.DisplayName ?? r.Email ?? "",
                        Email = r.Email,
                        Type = r.Type == MsgReader.Outlook.RecipientType.To ? RecipientType.To : r.Type == MsgReader.Outlook.RecipientType.Cc ? RecipientType.CC
                            : r.Type == MsgReader.Outlook.RecipientType.Bcc ? RecipientType.BCC : RecipientType.Unknown,
                    });
                Attachments = new List<Attachment>();
                foreach (object a in msg.Attachments)
                {
                    MsgReader.Outlook.Storage.Attachment file = a as MsgReader.Outlook.Storage.Attachment;
                    MsgReader.Outlook.Storage.Message inner = a as MsgReader.Outlook.Storage.Message;
                    if (file != null)
                        Attachments.Add(new Attachment { Filename = file.FileName, Data = file.Data });
                    else if (inner != null)
                    {
                        MemoryStream data = new MemoryStream();
                        inner.Save(data);
                        Attachments.Add(new Attachment { Filename = (inner.Subject ?? "message") + ".msg", Data = data.ToArray() });
                    }
                }
            }

            public string Subject { get; private set; }
            public string From { get; private set; }
            public DateTime ReceivedOrSentTime { get; private set; }
            public List<Recipient> Recipients { get; private set; }
            public List<Attachment> Attachments { get; private set; }

            /// <summary>Removes the attachments and embedded messages from the message (not from the file read).</summary>
            public void ClearSubMessagesAndAttachments()
            {
                foreach (object a in new List<object>(msg.Attachments))
                    msg.DeleteAttachment(a);
            }

            public void Save(string path)
            {
                msg.Save(path);
            }
        }
    }
}

namespace OutLookFile.Windows.Forms
{
    public class OutlookDataObject
    {
        private readonly IDataObject data;

        public OutlookDataObject(IDataObject data)
        {
            this.data = data;
        }

        /// <summary>
        /// FileGroupDescriptorW / FileGroupDescriptor: the names of the files dragged (string[]), read from the
        /// descriptor block; FileContents: their contents (MemoryStream[]); any other format as the data gives it.
        /// </summary>
        public object GetData(string format)
        {
            object value = data.GetData(format);
            if (format == "FileGroupDescriptorW" || format == "FileGroupDescriptor")
            {
                MemoryStream block = value as MemoryStream;
                if (block == null)
                    return value;
                bool wide = format == "FileGroupDescriptorW";
                BinaryReader reader = new BinaryReader(block);
                block.Position = 0;
                string[] names = new string[reader.ReadInt32()];
                for (int i = 0; i < names.Length; i++)
                {
                    // Each FILEDESCRIPTOR holds 72 bytes of flags, sizes and times, then a 260-character name.
                    block.Position = 4 + i * (72 + 260 * (wide ? 2 : 1)) + 72;
                    string name = wide ? Encoding.Unicode.GetString(reader.ReadBytes(520)) : Encoding.Default.GetString(reader.ReadBytes(260));
                    names[i] = name.Substring(0, Math.Max(0, name.IndexOf('\0') < 0 ? name.Length : name.IndexOf('\0')));
                }
                return names;
            }
            if (format == "FileContents" && value is MemoryStream)
                return new MemoryStream[] { (MemoryStream)value };
            return value;
        }
    }
}
