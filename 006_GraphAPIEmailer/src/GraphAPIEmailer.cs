/*
 * Sends email through Microsoft Graph using an app-only client-secret credential read from the
 * application config file. A static constructor reads TenantId, ClientId and ClientSecret, fetches
 * a token once and builds one shared Graph client; SendMail turns its arguments into a send-mail
 * request body and posts it as the sendFrom user. Errors never reach callers as exceptions:
 * ReportError appends to the shared log and stores the exception, and SendMail returns 0 on
 * success or -1 on failure. All log and exception state is static and shared by every caller.
 */
using System;
using System.Collections.Generic;
using System.Configuration;
using System.Threading;
using System.Threading.Tasks;

using Azure.Core;
using Azure.Identity;

using MimeMapping;

using Microsoft.Graph;
using Microsoft.Graph.Models;
using Microsoft.Graph.Users.Item.SendMail;

namespace GraphAPIEmailer {
    public static class GraphAPIEmailer {
        /// <summary>
        /// Holds only the most recent failure and is not reset by ClearLog or by a later successful
        /// send, so check the SendMail return value before reading it.
        /// </summary>
        private static Exception _exception;
        private static GraphServiceClient? _graphClient;
        private static List<string> _logMessages;
        /// <summary>
        /// Within this class the token is read only to log its expiry time; the Graph client is
        /// handed the credential itself.
        /// </summary>
        private static AccessToken? _accessToken;

        public static Exception Exception { get { return _exception; } }
        public static List<string> LogMessages { get { return _logMessages; } }

        /// <summary>
        /// Runs once, on first use of the class. Any failure is caught and recorded, leaving
        /// _graphClient null, so later SendMail calls skip the send and return -1.
        /// </summary>
        static GraphAPIEmailer()
        {
            _logMessages = new List<string>();

            try
            {
                _logMessages.Add("Reading config file to get Azure Settings");
                // With client-credential flow, the ".default" scope requests whatever application
                // permissions are granted to the app registration.
                var scopes = new[] { "https://graph.microsoft.com/.default" };

                string tenantId = ConfigurationManager.AppSettings["TenantId"];
                string clientId = ConfigurationManager.AppSettings["ClientId"];
                string clientSecret = ConfigurationManager.AppSettings["ClientSecret"];

                _logMessages.Add("Initialising GraphAPI Client");
                var options = new TokenCredentialOptions
                {
                    AuthorityHost = AzureAuthorityHosts.AzurePublicCloud
                };

                var clientSecretCredential = new ClientSecretCredential(tenantId, clientId, clientSecret, options);

                // Fetching a token here makes bad settings fail during construction rather than at
                // the first send, which leaves _graphClient null.
                _accessToken = clientSecretCredential.GetToken(new TokenRequestContext(scopes),new CancellationToken());
                _logMessages.Add(_accessToken.Value.ExpiresOn.ToString());
                _graphClient = new GraphServiceClient(clientSecretCredential, scopes);

                _logMessages.Add("Completing Class Constructor");

            }
            catch (Exception ex)
            {
                ReportError("Erroring Class Constructor",ex);
            }
        }
        public static void ClearLog()
        {
            // Swaps in a new list rather than emptying the old one, so a list reference taken
            // earlier from LogMessages keeps its old entries.
            _logMessages = new List<string>();
        }

        /// <summary>
        /// contentType picks HTML or plain text, and a null recipientList or ccList simply adds no
        /// recipients of that kind. attachmentList holds file paths that are read from disk.
        /// </summary>
        public async static Task<int> SendMail(string subject, string contentType, string content, string sendFrom, List<string> recipientList, List<string>? ccList = null, List<string>? attachmentList = null,bool? saveToSentItems = true)
        {
            int retVal = 0;

            try
            {
                _logMessages.Add("Building Email Request Body");
                var apiRequest = new SendMailPostRequestBody();

                apiRequest.Message = new Microsoft.Graph.Models.Message();
                apiRequest.Message.Subject = subject;

                apiRequest.Message.Body = new Microsoft.Graph.Models.ItemBody();
                apiRequest.Message.Body.ContentType = Microsoft.Graph.Models.BodyType.Text;
                // The comparison ignores case, so "html" or "Html" gives Html, while "text/html"
                // falls back to Text. A null contentType throws here and SendMail returns -1.
                if (contentType.ToUpper() == "HTML") apiRequest.Message.Body.ContentType = Microsoft.Graph.Models.BodyType.Html;
                apiRequest.Message.Body.Content = content;

                _logMessages.Add("Setting basic Email properties");
                if (recipientList != null)
                {
                    apiRequest.Message.ToRecipients = new List<Recipient>();
                    foreach (var recipient in recipientList)
                    {
                        var item = new Microsoft.Graph.Models.Recipient();
                        item.EmailAddress = new Microsoft.Graph.Models.EmailAddress();
                        item.EmailAddress.Address = recipient;
                        apiRequest.Message.ToRecipients.Add(item);
                    }
                    _logMessages.Add("Setting recipients properties");
                }

                if (ccList != null)
                {
                    apiRequest.Message.CcRecipients = new List<Microsoft.Graph.Models.Recipient>();
                    foreach (var cc in ccList)
                    {
                        var item = new Microsoft.Graph.Models.Recipient();
                        item.EmailAddress = new Microsoft.Graph.Models.EmailAddress();
                        item.EmailAddress.Address = cc;
                        apiRequest.Message.CcRecipients.Add(item);
                    }
                    _logMessages.Add("Setting CC recipients properties");
                }

                if (attachmentList != null)
                {
                    List<Microsoft.Graph.Models.Attachment> fileAttachments = new List<Microsoft.Graph.Models.Attachment>();

                    foreach (var attachment in attachmentList)
                    {
                        // Strips the directory, for example "C:\reports\q1.pdf" becomes "q1.pdf".
                        // That name serves as the attachment name and content id, and its
                        // extension selects the MIME type.
                        var strippedFileName = System.IO.Path.GetFileName(attachment);

                        // Loads the whole file into memory. A missing or unreadable file throws,
                        // which aborts the whole send rather than skipping that attachment.
                        byte[] fileBytes = System.IO.File.ReadAllBytes(attachment);

                        var mimeType = MimeUtility.GetMimeMapping(strippedFileName);

                        var fileAttachment = new Microsoft.Graph.Models.FileAttachment();
                        fileAttachment.ContentBytes = fileBytes;
                        fileAttachment.ContentType = mimeType;
                        fileAttachment.ContentId = strippedFileName;
                        fileAttachment.Name = strippedFileName;

                        fileAttachments.Add(fileAttachment);
                    }
                    apiRequest.Message.Attachments = fileAttachments;
                    _logMessages.Add("Setting Attachments properties");
                }

                apiRequest.SaveToSentItems = saveToSentItems;

                if (_graphClient != null)
                {
                    _logMessages.Add("Sending Email Request");
                    await _graphClient.Users[sendFrom].SendMail.PostAsync(apiRequest);
                }
                else
                {
                    // Throwing routes the uninitialised case through the same catch, so it is
                    // logged and returns -1 like any other failure.
                    throw new InvalidOperationException("GraphAPI Client is not initialised");
                }

                _logMessages.Add("Completing Email Request");
            }
            catch (Exception ex)
            {
                retVal = -1;
                ReportError("Erroring SendMail", ex);
            }

            return retVal;
        }

        /// <summary>
        /// Logs the caller's context, then the exception message and one level of inner exception.
        /// Deeper inner exceptions are reachable only through the stored Exception.
        /// </summary>
        private static void ReportError(string message, Exception ex)
        {
            _logMessages.Add(message);
            _exception = ex;
            _logMessages.Add(ex.Message);
            if (ex.InnerException != null)
            {
                _logMessages.Add(ex.InnerException.Message);
            }
        }
    }
}
