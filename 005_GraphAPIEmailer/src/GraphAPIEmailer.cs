/*
 * Sends one e-mail through Microsoft Graph from the mailbox named by sendFrom, using an app
 * credential read from appSettings, and then checks that mailbox's sent folders to confirm the
 * send. SendMail validates its arguments and turns each recipient string into a Recipient via
 * ExtractEmail and ExtractDisplayName. It loads files through SetupAttachment, posts the request,
 * and calls CheckMessageSent, which finds the folders and asks GetLastMessageSubject whether the
 * newest message has the same subject. Apart from argument validation, errors are not rethrown;
 * they go into the static ex and messages fields, which each SendMail call clears first, so
 * callers read Exception and LogMessages after a call and before the next one.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.IO;
using System.Threading.Tasks;
using Azure.Identity;
using Microsoft.Graph;
using Microsoft.Graph.Models;
using Microsoft.Graph.Users.Item.SendMail;

namespace GraphAPIEmailer
{
    public static class GraphAPIEmailer
    {
        /// <summary>
        /// Last recorded error; it can be set even when SendMail returns 1, for example by a failed
        /// attachment read or an attachment mismatch found during the sent-folder check.
        /// </summary>
        static Exception ex = null;
        /// <summary>
        /// Created lazily by AddMessage, so LogMessages is null when nothing was logged rather than
        /// an empty list.
        /// </summary>
        static List<string> messages = null;

        public static Exception Exception => ex;
        public static List<string> LogMessages => messages;

        /// <summary>
        /// SendMail calls this on entry, so the error and log of one send never carry into the next
        /// result.
        /// </summary>
        public static void ClearLog()
        {
            ex = null;
            messages = null;            
        }

        // Azure: the app's credentials come from the exe's appSettings
        private static readonly string tenantId = ConfigurationManager.AppSettings["TenantId"];
        /// <summary>
        /// Static readonly initializers run once when the class is first used, so a config change
        /// made afterwards is not seen by the running process.
        /// </summary>
        private static readonly string clientId = ConfigurationManager.AppSettings["ClientId"];
        private static readonly string clientSecret = ConfigurationManager.AppSettings["ClientSecret"];

        // recipientList can consist of e-mails and display names, out of which the later ones won't be showed,
        // in case they are not in AD and sent from inside of the org, it will take the display name as e-mail.
        // example: "email@domain.com Display name" or "email@domain.com"
        // e-mails pattern: [^@\s]+@[^@\s]+\.[^@\s]+
        // 'content' can be both: 'text' or 'html'

        public static async Task<int> SendMail(
            string subject,
            string contentType,
            string content,
            string sendFrom,
            List<string> recipientList,
            List<string> ccList = null,
            List<string> attachmentList = null,
            bool? saveToSentItems = true)
        {
            // Clearing happens before validation, so a call that throws ArgumentNullException also
            // wipes the previous call's log.
            ClearLog();

            // Validation failures are thrown to the caller instead of being recorded; ccList and
            // attachmentList may be null, and only recipientList must hold at least one entry.
            if (string.IsNullOrEmpty(subject)) { throw new ArgumentNullException("Invalid/Empty Subject"); }
            if (string.IsNullOrEmpty(contentType)) { throw new ArgumentNullException("Invalid/Empty ContentType"); }
            if (string.IsNullOrEmpty(content)) { throw new ArgumentNullException("Invalid/Empty Content"); }
            if (string.IsNullOrEmpty(sendFrom)) { throw new ArgumentNullException("Invalid/Empty SendFrom"); }
            if (recipientList == null || recipientList.Count == 0) { throw new ArgumentNullException("Invalid/Empty RecipientList"); }
            
            // Stays 0 unless a sent-folder check confirms the message, so 0 means unconfirmed
            // rather than certainly failed.
            var mailSent = 0;

            try
            {
                // Only the exact string "text" selects a plain-text body; any other value,
                // including "Text", sends HTML.
                var requestBody = new SendMailPostRequestBody
                {
                    Message = new Message
                    {
                        Subject = subject,
                        Body = new ItemBody
                        {
                            ContentType = ((contentType == "text") ? BodyType.Text : BodyType.Html),
                            Content = content,
                        },
                        ToRecipients = new List<Recipient>(),
                        CcRecipients = new List<Recipient>(),
                        BccRecipients = new List<Recipient>(),
                    },

                    SaveToSentItems = saveToSentItems,
                };

                if (recipientList != null)
                {
                    foreach (var emailEntry in recipientList)
                    {
                        var recipient = new Recipient();
                        var email = ExtractEmail(emailEntry);
                        var name = ExtractDisplayName(emailEntry);
                        recipient.EmailAddress = new EmailAddress();                        

                        if (!string.IsNullOrEmpty(email))
                            recipient.EmailAddress.Address = email;

                        if (!string.IsNullOrEmpty(name))
                            recipient.EmailAddress.Name = name;

                        // Recipients are added only while no error is recorded in ex.
                        if (ex == null)
                            requestBody.Message.ToRecipients.Add(recipient);
                    }
                }

                if (ccList != null)
                {
                    // Parsed the same way as the To list; there is no Bcc input, so BccRecipients
                    // stays empty.
                    foreach (var emailEntry in ccList)
                    {
                        var recipient = new Recipient();
                        var email = ExtractEmail(emailEntry);
                        var name = ExtractDisplayName(emailEntry);
                        recipient.EmailAddress = new EmailAddress();

                        if (!string.IsNullOrEmpty(email))
                            recipient.EmailAddress.Address = email;

                        if (!string.IsNullOrEmpty(name))
                            recipient.EmailAddress.Name = name;

                        if (ex == null)
                            requestBody.Message.CcRecipients.Add(recipient);
                    }
                }

                // The list is created here so SetupAttachment can append to it; with a null
                // attachmentList, Attachments stays null, which GetLastMessageSubject treats as
                // nothing to compare.
                if (attachmentList != null)
                {
                    requestBody.Message.Attachments = new List<Attachment>();
                    SetupAttachment(ref requestBody, attachmentList);
                }

                // A new credential and client are built on each call, and this client is handed to
                // CheckMessageSent so the check does not build its own.
                var authProvider = new ClientSecretCredential(tenantId, clientId, clientSecret);

                var graphClient = new GraphServiceClient(authProvider);
                // With an app credential there is no signed-in user, so the sending mailbox is
                // picked by this id or address.
                await graphClient.Users[sendFrom].SendMail.PostAsync(requestBody);

                // sendFrom fills both mailbox arguments, so the folder listing and the message
                // reads use the same mailbox.
                mailSent = await CheckMessageSent(subject, sendFrom, sendFrom, requestBody, graphClient);
            }
            catch (Exception e)
            {
                // The check runs with no request body and no client: CheckMessageSent builds a
                // fresh client, and the attachment comparison is skipped because requestBody is
                // null.
                try
                {
                    // An error may be reported even though the message was sent,
                    // so check the sent folders before reporting it
                    mailSent = await CheckMessageSent(subject, sendFrom, sendFrom, null, null);

                    // The caught error is recorded only when no sent folder shows the subject; if
                    // the check finds it, the send counts as done and this error is not stored.
                    if (mailSent == 0)
                    {
                        // save exception to return
                        ex = e;

                        // One message is logged: the inner exception's if there is one, otherwise
                        // the outer one's.
                        if (e.InnerException != null)
                            AddMessage(e.InnerException.Message);
                        else
                            AddMessage(e.Message);
                    }
                }
                catch (Exception ie)
                {
                    // If the check itself fails, ex keeps the original send error while the log
                    // gets the check's error text.
                    ex = e; // save main exception anyway
                    AddMessage(ie.Message);
                }
            }

            // 1 when a sent folder's newest message has this subject, otherwise 0.
            return mailSent;
        }

        private static void SetupAttachment(ref SendMailPostRequestBody requestBody, List<string> attachmentList)
        {
            // Each path is read fully into memory; a file that fails records its error, and later
            // files are still read but no longer added because ex is then set, while the mail
            // itself is still sent.
            foreach (var attachment in attachmentList)
            {
                try
                {
                    var contentBytes = File.ReadAllBytes(attachment);

                    // Every file is labelled application/pdf whatever its extension; Name is the
                    // bare file name and Size the byte count, both later compared by
                    // GetLastMessageSubject.
                    var newAttachment = new FileAttachment()
                    {
                        OdataType = "#microsoft.graph.fileAttachment",
                        ContentType = "application/pdf",
                        ContentBytes = contentBytes,
                        Size = contentBytes.Length,
                        Name = Path.GetFileName(attachment),
                    };

                    if (ex == null)
                        requestBody.Message.Attachments.Add(newAttachment);
                }
                catch (Exception e)
                {
                    ex = e; // save main exception anyway

                    if (e.InnerException != null)
                        AddMessage(e.InnerException.Message);
                    else
                        AddMessage(e.Message);
                }
            }
        }

        // Folder Ids -------------------

        // Search Me -> top to look for folder
        // Search e.g. "Encaminhadas" folder -> if contains mail, output should be 1, otherwise 0 (or negative - for errors)

        private static async Task<int> CheckMessageSent(string subject, string userEmail, string sendFrom, SendMailPostRequestBody requestBody, GraphServiceClient graphClient)
        {
            // An empty id means the named folder was not found, and GetLastMessageSubject then
            // reads the well-known SentItems folder instead.
            var encaminhadasFolderId = "";
            var sentItemsFolderId = "";

            if (graphClient == null)
            {
                var authProvider = new ClientSecretCredential(tenantId, clientId, clientSecret);

                graphClient = new GraphServiceClient(authProvider);
            }

            // Only the first 10 folders returned are listed, so a folder outside that page is not
            // found.
            var mailFolders = await graphClient.Users[userEmail].MailFolders.GetAsync((requestConfiguration) =>
            {
                requestConfiguration.QueryParameters.Top = 10;
            });

            foreach (var folder in mailFolders.Value)
            {
                // Display names are matched exactly; a mailbox with neither name leaves both ids
                // empty.
                if (folder.DisplayName == "Encaminhadas")
                    encaminhadasFolderId = folder.Id;

                if (folder.DisplayName == "Itens Enviados")
                    sentItemsFolderId = folder.Id;

                if (!string.IsNullOrEmpty(encaminhadasFolderId) && !string.IsNullOrEmpty(sentItemsFolderId))
                    break; // We have the folders, exit loop
            }

            // Both folders are always checked; when both ids are empty the same SentItems folder
            // is read twice.
            var valE = await GetLastMessageSubject(subject, userEmail, sendFrom, requestBody, encaminhadasFolderId, graphClient);
            var valS = await GetLastMessageSubject(subject, userEmail, sendFrom, requestBody, sentItemsFolderId, graphClient);            

            // A match in either folder confirms the send; a failure inside GetLastMessageSubject
            // yields 0 here and leaves its error in ex.
            if (valE == 1 || valS == 1)            
                return 1;            
            else
                return 0;
        }

        /// <summary>
        /// Reads the two newest messages of a folder with attachments expanded, compares the first
        /// one's attachments with the request, and returns 1 when that message's subject equals
        /// subject exactly.
        /// </summary>
        private static async Task<int> GetLastMessageSubject(string subject, string userEmail, string sendFrom, SendMailPostRequestBody requestBody = null, string folderId = null, GraphServiceClient graphClient = null)
        {
            MessageCollectionResponse mailList = null;

            try
            {
                if (string.IsNullOrEmpty(folderId))
                {
                    // userEmail and sendFrom carry the same value in every call made here, so the
                    // two branches differ only in the folder read.
                    mailList = await graphClient.Users[sendFrom].MailFolders["SentItems"].Messages.GetAsync((requestConfiguration) =>
                    {
                        requestConfiguration.QueryParameters.Top = 2;
                        requestConfiguration.QueryParameters.Expand = new[] { "attachments" };
                    });
                }
                else
                {
                    mailList = await graphClient.Users[userEmail].MailFolders[folderId].Messages.GetAsync((requestConfiguration) =>
                    {
                        requestConfiguration.QueryParameters.Top = 2;
                        requestConfiguration.QueryParameters.Expand = new[] { "attachments" };
                    });
                }

                // help troubleshoot if some attachment is too big (will end the message before)
                var i = 0;
                // Only Value[0] is examined; in an empty folder that index throws, and the catch
                // turns it into 0 with the error recorded.
                foreach (var attachment in mailList.Value[0].Attachments ?? new List<Attachment>())
                {
                    var name = attachment.Name;
                    var size = attachment.Size;
                    // Without request attachments there is nothing to compare, as on SendMail's
                    // catch path where requestBody is null.
                    if (requestBody == null || requestBody.Message.Attachments == null || requestBody.Message.Attachments.Count == 0)
                        break;
                    // Attachments are paired by position; for a 1000-byte file returned as 1200
                    // bytes the "too big" error is set, and returned as 800 bytes the mismatch
                    // error, but neither changes the return value.
                    if (name != requestBody.Message.Attachments[i].Name || size != requestBody.Message.Attachments[i].Size)
                    {
                        if (size > requestBody.Message.Attachments[i].Size)
                        {
                            ex = new Exception("'" + name + "'" + " is too big to be sent (" + size + ")");
                        }
                        else
                        {
                            ex = new Exception(i + " Attachment is not the same as inbox message (" + size + " / " + requestBody.Message.Attachments[i].Size + ")");
                        }
                    }
                    i++;
                }

                // The result rests on the subject alone, so an earlier message with the same
                // subject at the top also counts as sent.
                if (mailList.Value[0].Subject == subject)
                    return 1;                
            }
            catch (Exception e)
            {
                ex = e; // save main exception anyway
                AddMessage(e.InnerException != null ? e.InnerException.Message : e.Message);
                return 0;
            }

            return 0;
        }

        /// <summary>
        /// Appends to the log shared by all methods, creating the list on first use.
        /// </summary>
        private static void AddMessage(string message)
        {
            if (messages == null)
                messages = new List<string>();

            messages.Add(message);
        }

        // Helpers

        private static string ExtractEmail(string input)
        {
            //This regex pattern is designed to match various email formats according to the RFC 5322 standard. 
            //It includes: The local part (before the @ symbol) can contain alphanumeric characters 
            //(both uppercase and lowercase), as well as special characters like periods (.), percent signs (%), 
            //plus signs (+), underscores (_), and hyphens (-)...
            var pattern = @"\b[a-zA-Z0-9._%+-]+@[a-zA-Z0-9.-]+\.[a-zA-Z]{2,}\b";
            // Matches the first address-like token only, with a top-level domain of at least 2
            // letters.
            var match = System.Text.RegularExpressions.Regex.Match(input, pattern);
            // Returns an empty string rather than null when no address is found.
            return match.Success ? match.Value : "";
        }
        
        private static string ExtractDisplayName(string input)
        {
            return input?.Trim()?.Replace(ExtractEmail(input ?? ""), "")?.Trim() ?? "";
        }
    }    

}
