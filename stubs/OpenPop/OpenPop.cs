// Stand-in for OpenPop, the POP3 client and MIME reader that 001's PopInterface uses to collect the
// transmission returns (ARL, RSP, service messages) from the mailbox. OpenPop is not on NuGet; this keeps
// its names and the members PopInterface calls, and does the work with MailKit (POP3) and MimeKit (MIME).
// Message numbers are 1-based, as PopInterface counts them. See the README's Stand-ins section.
using System;
using System.Collections.Generic;
using System.Collections.Specialized;
using System.IO;
using System.Net.Security;
using MailKit.Security;
using MimeKit;
using MimeKit.Utils;
using OpenPop.Mime;
using OpenPop.Mime.Header;

namespace OpenPop.Pop3
{
    public class Pop3Client : IDisposable
    {
        private readonly MailKit.Net.Pop3.Pop3Client client = new MailKit.Net.Pop3.Pop3Client();

        public void Connect(string hostname, int port, bool useSsl, int receiveTimeout, int sendTimeout, RemoteCertificateValidationCallback certificateValidator)
        {
            client.Timeout = Math.Max(receiveTimeout, sendTimeout);
            client.ServerCertificateValidationCallback = certificateValidator;
            client.Connect(hostname, port, useSsl ? SecureSocketOptions.SslOnConnect : SecureSocketOptions.None);
        }

        public void Authenticate(string username, string password) => client.Authenticate(username, password);

        public int GetMessageCount() => client.Count;

        public MessageHeader GetMessageHeaders(int messageNumber) => new MessageHeader(client.GetMessageHeaders(messageNumber - 1));

        public Message GetMessage(int messageNumber)
        {
            using (var stream = client.GetStream(messageNumber - 1))
            using (var copy = new MemoryStream())
            {
                stream.CopyTo(copy);
                return new Message(copy.ToArray());
            }
        }

        /// <summary>Marks the message; the server deletes it when the session ends (Dispose).</summary>
        public void DeleteMessage(int messageNumber) => client.DeleteMessage(messageNumber - 1);

        public void Dispose()
        {
            if (client.IsConnected) client.Disconnect(true);
            client.Dispose();
        }
    }
}

namespace OpenPop.Mime.Header
{
    public class MessageHeader
    {
        public string Subject { get; }
        public string ContentDescription { get; }
        /// <summary>The message ids of In-Reply-To, without their angle brackets.</summary>
        public List<string> InReplyTo { get; } = new List<string>();
        /// <summary>Every header by name (case-insensitive); a name that is absent gives Nothing.</summary>
        public NameValueCollection UnknownHeaders { get; } = new NameValueCollection();

        internal MessageHeader(HeaderList headers)
        {
            Subject = headers[HeaderId.Subject] ?? "";
            ContentDescription = headers[HeaderId.ContentDescription] ?? "";
            var inReplyTo = headers[HeaderId.InReplyTo];
            if (!string.IsNullOrEmpty(inReplyTo)) InReplyTo.AddRange(MimeUtils.EnumerateReferences(inReplyTo));
            foreach (var h in headers) UnknownHeaders.Add(h.Field.ToUpperInvariant(), h.Value);
        }
    }
}

namespace OpenPop.Mime
{
    public class Message
    {
        private readonly MimeMessage mime;

        /// <summary>The message as received, headers and body.</summary>
        public byte[] RawMessage { get; }

        public Message(byte[] rawMessage)
        {
            RawMessage = rawMessage;
            mime = MimeMessage.Load(new MemoryStream(rawMessage));
        }

        /// <summary>
        /// The leaf parts that carry a file rather than the message text: those marked as attachments,
        /// those with a Content-Description, and those that are not text.
        /// </summary>
        public List<MessagePart> FindAllAttachments()
        {
            var list = new List<MessagePart>();
            foreach (var entity in mime.BodyParts)
            {
                if (!(entity is MimePart part)) continue;
                bool isText = part.ContentType.IsMimeType("text", "plain") || part.ContentType.IsMimeType("text", "html");
                if (part.IsAttachment || part.Headers.Contains(HeaderId.ContentDescription) || !isText)
                    list.Add(new MessagePart(part));
            }
            return list;
        }
    }

    public class MessagePart
    {
        public string ContentDescription { get; }
        public string FileName { get; }
        /// <summary>The decoded content.</summary>
        public byte[] Body { get; }
        public System.Net.Mime.ContentDisposition ContentDisposition { get; }

        internal MessagePart(MimePart part)
        {
            ContentDescription = part.Headers[HeaderId.ContentDescription] ?? "";
            FileName = part.FileName ?? "";
            using (var body = new MemoryStream())
            {
                part.Content?.DecodeTo(body);
                Body = body.ToArray();
            }
            var disposition = part.Headers[HeaderId.ContentDisposition];
            if (!string.IsNullOrEmpty(disposition))
            {
                try { ContentDisposition = new System.Net.Mime.ContentDisposition(disposition); }
                catch (FormatException) { ContentDisposition = new System.Net.Mime.ContentDisposition(part.IsAttachment ? "attachment" : "inline"); }
            }
        }
    }
}
