/*
 * Builds and sends one e-mail through SMTP, either directly or on a BackgroundWorker. Construction
 * loads account, server and recipient settings through the virtual Configure, decoding the stored
 * user name and password from Base64. SendMail applies those settings to the shared SmtpClient,
 * builds a fresh MailMessage through the virtual ConfigureMailMessage, CreateMessageSubject and
 * CreateMessageBody hooks, sends it and disposes it, logging any exception and returning false.
 * SendAsyncMail runs SendMail on a worker thread, and the completion handler logs the outcome and
 * then disposes the shared client.
 */
using System;
using System.Collections.Generic;
using System.ComponentModel;
using System.Net;
using System.Net.Mail;
using System.Text;
using System.Text.RegularExpressions;

namespace SharkNet2cs.EmailPushService
{
    class BasisEmailPushService
    {
        public string UserName { get; set; } = "";
        public string Password { get; set; } = "";

        /// <summary>
        /// the FQDN name of the smtp server 
        /// </summary>
        public string SmtpServer { get; set; } = "Localhost";
        /// <summary>
        /// SMTP port; @see http://en.wikipedia.org/wiki/Simple_Mail_Transfer_Protocol#Ports
        /// </summary>
        public int Port { get; set; } = 25;
        /// <summary>
        /// use ssl? false for no
        /// </summary>
        public bool SSL { get; set; } = true;

        public string SendAddress { get; set; } = "";
        public string SendName { get; set; } = "";
        public string ReceiveAddress { get; set; } = "";
        public string CCAddress { get; set; } = "";
        public string BCCAddress { get; set; } = "";

        /// <summary>
        /// These message options are protected so subclasses can change them before SendMail reads
        /// them; MessagePriority starts as MailPriority.Normal, the enum's zero value.
        /// </summary>
        protected MailPriority MessagePriority;
        protected string MessageSubject = "";
        protected string MessageBody = "";
        protected bool MessageDeliveryReceipt;
        protected bool MessageReadReceipt;
        protected bool IsMessageBodyHtml = true;
        protected Encoding MessageBodyEncoding = Encoding.UTF8;
        protected List<string> Attachments = new List<string>();

        /// <summary>
        /// Created once in the constructor and reused by each SendMail call until
        /// RunWorkerCompleted disposes it.
        /// </summary>
        private SmtpClient smtpClient;
        private MailMessage message;
        private BackgroundWorker backgroundWorker;

        //---------------------------------------------------------------------
        public BasisEmailPushService()
        {
            // Configure runs before smtpClient and backgroundWorker exist, and being virtual, an
            // override runs before the derived class's own constructor body, so it must not rely
            // on either.
            Configure();

            smtpClient = new SmtpClient();
            backgroundWorker = new BackgroundWorker();
            backgroundWorker.DoWork += new DoWorkEventHandler(DoWork);
            backgroundWorker.RunWorkerCompleted += new RunWorkerCompletedEventHandler(RunWorkerCompleted);

        }

        //---------------------------------------------------------------------
        public virtual void Configure()
        {
            // Decrypt throws FormatException when a stored value is not valid Base64, which makes
            // the constructor throw.
            UserName = Decrypt(Properties.Settings.Default.MailParamSenderUsername);
            Password = Decrypt(Properties.Settings.Default.MailParamSenderPassword);
            SendAddress = Properties.Settings.Default.MailParamSenderMailAddress;
            SendName = Properties.Settings.Default.MailParamSenderName;
            SmtpServer = Properties.Settings.Default.MailParamSmtpServer;
            Port = Properties.Settings.Default.MailParamPort;
            SSL = Properties.Settings.Default.MailParamSSL;
            ReceiveAddress = Properties.Settings.Default.MailParamRecipientMailAddress;
        }

        //---------------------------------------------------------------------
        void ConfigureSmtpClient()
        {
            // Called at the start of every SendMail, so property changes made after construction
            // take effect on the next send.
            if (smtpClient != null)
            {
                smtpClient.Host = SmtpServer;
                smtpClient.Port = Port;
                smtpClient.Credentials = new NetworkCredential(UserName, Password);
                smtpClient.EnableSsl = SSL;
            }
        }

        //---------------------------------------------------------------------
        protected virtual void ConfigureMailMessage()
        {
            message = new MailMessage();
            message.From = new MailAddress(SendAddress, SendName);
            // Each field may hold several semicolon-separated addresses; an empty field adds none,
            // so CC and BCC are optional.
            AddAddresses(message.To, ReceiveAddress);
            AddAddresses(message.CC, CCAddress);
            AddAddresses(message.Bcc, BCCAddress);
            message.BodyEncoding = MessageBodyEncoding;
            message.Priority = MessagePriority;

            //---------Delivery Receipt----------
            if (MessageDeliveryReceipt)
            {
                // Requests delivery status notifications for success, failure and delay.
                message.DeliveryNotificationOptions = DeliveryNotificationOptions.OnSuccess | DeliveryNotificationOptions.OnFailure | DeliveryNotificationOptions.Delay;
            }


            //---------Read Receipt----------
            if (MessageReadReceipt)
            {
                // Both headers ask the recipient's client to send a read notice back to the From
                // address set above.
                message?.Headers.Add("Return-Receipt-To", message.From.Address);
                message?.Headers.Add("Disposition-Notification-To", message.From.Address);
            }
        }

        //---------------------------------------------------------------------
        void AddAddresses(MailAddressCollection Col, string Text)
        {
            // Example: "x; ;y" splits into three parts, the blank middle part trims to empty and
            // is skipped, and two addresses are added. Add throws FormatException on a malformed
            // address, which SendMail catches and logs.
            if (!string.IsNullOrEmpty(Text))
            {
                foreach (string item in Text.Split(';'))
                {
                    string s = item.Trim();
                    if (!string.IsNullOrEmpty(s)) Col?.Add(s);
                }
            }
        }

        //---------------------------------------------------------------------
        protected virtual string CreateMessageSubject()
        {
            // Subject and body hooks are virtual so subclasses can supply other content; the
            // results are also stored in MessageSubject and MessageBody.
            MessageSubject = EmailPushServiceStrings.HtmlTestMailSubject;
            return MessageSubject;
        }

        //---------------------------------------------------------------------
        protected virtual string CreateMessageBody()
        {
            MessageBody = EmailPushServiceStrings.HtmlTestMailBody + EmailPushServiceStrings.AutoGenerated;
            return MessageBody;
        }

        //---------------------------------------------------------------------
        public bool SendMail()
        {
            bool OK = true;
            try
            {
                ConfigureSmtpClient();
                ConfigureMailMessage();

                // A new message is built on every call because the previous one was disposed in
                // the finally block.
                if (message != null)
                {
                    message.IsBodyHtml = IsMessageBodyHtml;
                    // The subject uses the same encoding as the body.
                    message.SubjectEncoding = MessageBodyEncoding;
                    message.Subject = CreateMessageSubject();
                    message.Body = CreateMessageBody();

                    // An empty body from CreateMessageBody suppresses the send without an error,
                    // and SendMail still returns true.
                    if (message.Body != string.Empty) smtpClient?.Send(message);
                }
            }
            //------------------------ 
            catch (Exception e)
            {
                // Any failure, from address parsing to the SMTP exchange, is logged with the full
                // inner-exception chain and reported as false instead of being thrown.
                OK = false;
                Form1.LogMessageToFile(" SendMail() : " + GetExceptionMessages(e));
            }
            finally
            {
                message?.Dispose();
            }
            return OK;
        }

        //---------------------------------------------------------------------
        public void SendAsyncMail()
        {
            // BackgroundWorker throws InvalidOperationException if a previous run on this instance
            // is still busy.
            backgroundWorker.RunWorkerAsync();
        }

        //---------------------------------------------------------------------
        protected virtual void DoWork(object sender, DoWorkEventArgs e)
        {
            // The bool from SendMail becomes e.Result; because SendMail catches its own
            // exceptions, a failure normally arrives as false rather than as e.Error.
            e.Result = SendMail();
        }

        //---------------------------------------------------------------------
        void RunWorkerCompleted(object sender, RunWorkerCompletedEventArgs e)
        {
            string TextLine = string.Empty;
            // Error is checked before Result because reading Result when Error is set throws.
            if (e.Error != null) TextLine = GetExceptionMessages(e.Error);
            else if (e.Cancelled) TextLine = EmailPushServiceStrings.MailStateCancel;
            else TextLine = (bool)e.Result ? EmailPushServiceStrings.MailStateOK : "Email not sent.";
            Form1.LogMessageToFile(" SendAsyncMail() : " + TextLine);
            // Each asynchronous send has a service object of its own, so its client is released here.
            smtpClient.Dispose();
        }

        //+++++++++++++++++++++++++++++++++++++++++++
        // statische Funktionen

        //---------------------------------------------------------------------
        /// <summary>
        /// encode a cleartext as Base64
        /// </summary>
        /// <param name="text">cleartext to encode</param>
        /// <returns>encoded text as a string</returns>
        public static string Encrypt(string text)
        {
            // Plain Base64 of the UTF-8 bytes with no key, reversed exactly by Decrypt; for
            // example "ab" gives "YWI=".
            return Convert.ToBase64String(System.Text.Encoding.UTF8.GetBytes(text));
        }

        //---------------------------------------------------------------------
        /// <summary>
        /// decode a Base64 encoded string
        /// </summary>
        /// <param name="text">the encoded string</param>
        /// <returns>decoded string (cleartext)</returns>
        public static string Decrypt(string text)
        {
            byte[] decbuff = Convert.FromBase64String(text);
            return System.Text.Encoding.UTF8.GetString(decbuff);
        }

        //---------------------------------------------------------------------
        public static string GetExceptionMessages(Exception ex)
        {
            // Recursion appends each inner exception's message after its outer one, one per line.
            string ResultString = ex.Message;
            if (ex.InnerException != null) { ResultString += (Environment.NewLine + GetExceptionMessages(ex.InnerException)); }
            // Later repeats of an exact line are set to null so the first occurrence keeps its
            // place; messages "A", "B", "A" from three nested exceptions give "A" and "B".
            String[] arr = Regex.Split(ResultString, Environment.NewLine);
            for (int i = 0; i < arr.Length; i++)
            {
                for (int j = i + 1; j < arr.Length; j++)
                {
                    if (arr[j] == arr[i])
                    {
                        arr[j] = null;
                    }
                }
            }
            // Null marks that nothing is appended yet, so a newline goes only between kept lines.
            ResultString = null;
            for (int i = 0; i < arr.Length; i++)
            {
                if (arr[i] != null)
                {
                    if (ResultString != null) ResultString += Environment.NewLine;
                    ResultString = ResultString + arr[i];
                }
            }
            return ResultString;
        }
    }
}
