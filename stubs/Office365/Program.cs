// Stand-in for the mail services the programs call, none of which can be had here:
//  - Office 365 SMTP on 587 (STARTTLS, then AUTH LOGIN/PLAIN);
//  - Azure sign-in on 443 (token endpoint; instance discovery answers 404);
//  - Microsoft Graph mail on 443: users/{u}/sendMail, and the mailFolders and SentItems lists,
//    newest first with attachments, built from what was sent;
//  - the BigHand middleware on 8080, which records each callback.
// Every mail it takes is written as a file to the folder that its starter names.
//   usage: Office365 <out folder> <server.pfx>
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Net;
using System.Net.Security;
using System.Net.Sockets;
using System.Security.Cryptography.X509Certificates;
using System.Text;
using System.Text.Json;
using System.Text.Json.Nodes;
using System.Text.RegularExpressions;
using System.Threading.Tasks;
using Microsoft.AspNetCore.Builder;
using Microsoft.AspNetCore.Hosting;
using Microsoft.AspNetCore.Http;
using Microsoft.Extensions.Logging;

// Hosts the token, Graph and callback endpoints on one Kestrel app bound to loopback, with HTTPS
// on 443 using the PFX from the second argument and plain HTTP on 8080, and runs the SMTP listener
// beside it on its own task. Graph sends are also kept in the in-memory sent map, newest first,
// which the SentItems query reads.
var outFolder = Directory.CreateDirectory(args[0]).FullName;
var certificate = X509CertificateLoader.LoadPkcs12FromFile(args[1], "");
var sent = new Dictionary<string, List<JsonObject>>(StringComparer.OrdinalIgnoreCase);
int count = 0;
string NextFile(string kind, string ext) => Path.Combine(outFolder, $"{DateTime.Now:yyyyMMdd-HHmmss}-{System.Threading.Interlocked.Increment(ref count):D4}-{kind}.{ext}");

var builder = WebApplication.CreateBuilder();
builder.Logging.SetMinimumLevel(LogLevel.Warning);
builder.WebHost.ConfigureKestrel(k =>
{
    k.Listen(IPAddress.Loopback, 443, o => o.UseHttps(certificate));
    k.Listen(IPAddress.Loopback, 8080);
});
var app = builder.Build();

app.MapGet("/common/discovery/instance", () => Results.NotFound());
// Issues a token for any tenant and any request body without checking credentials, unlike the
// Azure endpoint, which rejects bad client credentials.
app.MapPost("/{tenant}/oauth2/v2.0/token", (string tenant) => Results.Json(new
{
    access_token = "stand-in-" + Guid.NewGuid().ToString("N"),
    token_type = "Bearer",
    expires_in = 3600,
}));

app.MapPost("/v1.0/users/{user}/sendMail", async (string user, HttpRequest request) =>
{
    // Only the Bearer prefix is checked here and the token itself is never validated, whereas
    // Graph rejects an unknown token with 401.
    if (!request.Headers.Authorization.ToString().StartsWith("Bearer ")) return Results.Unauthorized();
    var body = (await JsonNode.ParseAsync(request.Body, new JsonNodeOptions { PropertyNameCaseInsensitive = true }))!.AsObject();
    var message = body["message"]!.AsObject();
    var recipients = (message["toRecipients"]?.AsArray() ?? new JsonArray()).Select(r => (string)r?["emailAddress"]?["address"]).ToList();
    if (recipients.Count == 0 || recipients.Any(a => a == null || !Regex.IsMatch(a, @"^[^@\s]+@[^@\s]+\.[^@\s]+$")))
        return Results.Json(new { error = new { code = "ErrorInvalidRecipients", message = "At least one recipient is not valid." } }, statusCode: 400);
    foreach (var attachment in message["attachments"]?.AsArray() ?? new JsonArray())
        attachment!["size"] = Convert.FromBase64String((string)attachment["contentBytes"] ?? "").Length;
    message["id"] = Guid.NewGuid().ToString("N");
    message["from"] = new JsonObject { ["emailAddress"] = new JsonObject { ["address"] = user } };
    File.WriteAllText(NextFile("graph", "json"), message.ToJsonString());
    if ((bool?)body["saveToSentItems"] != false)
        lock (sent) { if (!sent.ContainsKey(user)) sent[user] = new List<JsonObject>(); sent[user].Insert(0, message); }
    return Results.Accepted();
});

app.MapGet("/v1.0/users/{user}/mailFolders", (string user) => Results.Json(new
{
    value = new[] { new { id = "inbox", displayName = "Inbox" }, new { id = "sentitems", displayName = "Sent Items" } },
}));

app.MapGet("/v1.0/users/{user}/mailFolders/{folder}/messages", (string user, string folder, HttpRequest request) =>
{
    var top = int.TryParse(request.Query["$top"], out var t) ? t : 10;
    List<JsonObject> list;
    // Only SentItems holds messages, and only those sent with saveToSentItems not false; every
    // other folder, Inbox included, comes back empty, unlike a real mailbox.
    lock (sent) list = folder.Equals("SentItems", StringComparison.OrdinalIgnoreCase) && sent.TryGetValue(user, out var l) ? l.Take(top).ToList() : new List<JsonObject>();
    return Results.Content(new JsonObject { ["value"] = new JsonArray(list.Select(m => JsonNode.Parse(m.ToJsonString())).ToArray()) }.ToJsonString(), "application/json");
});

app.MapGet("/DorroLinBigHandMiddleware/callback/", (HttpRequest request) =>
{
    var q = request.Query;
    File.WriteAllText(NextFile("bighand", "txt"), $"itemId={q["itemId"]}\noption={q["option"]}\nclientName={q["clientName"]}\nEtag={q["Etag"]}\n");
    return Results.Ok("Complete");
});

_ = Task.Run(() => Smtp(587));
Console.WriteLine("Office 365 stand-in: SMTP 587, HTTPS 443, HTTP 8080; mail to " + outFolder);
app.Run();

async Task Smtp(int port)
{
    var listener = new TcpListener(IPAddress.Loopback, port);
    listener.Start();
    while (true)
    {
        var client = await listener.AcceptTcpClientAsync();
        _ = Task.Run(async () => { try { await SmtpSession(client); } catch (Exception e) { Console.WriteLine("SMTP: " + e.Message); } finally { client.Close(); } });
    }
}

async Task SmtpSession(TcpClient client)
{
    Stream stream = client.GetStream();
    var reader = new StreamReader(stream, Encoding.ASCII);
    var writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
    bool secure = false, authenticated = false;
    var to = new List<string>();
    await writer.WriteLineAsync("220 smtp stand-in ESMTP");
    while (await reader.ReadLineAsync() is string line)
    {
        var verb = line.Split(' ')[0].ToUpperInvariant();
        switch (verb)
        {
            case "EHLO":
            case "HELO":
                await writer.WriteLineAsync("250-stand-in");
                await writer.WriteLineAsync(secure ? "250 AUTH LOGIN PLAIN" : "250 STARTTLS");
                break;
            case "STARTTLS":
                await writer.WriteLineAsync("220 Ready to start TLS");
                var ssl = new SslStream(stream);
                await ssl.AuthenticateAsServerAsync(new SslServerAuthenticationOptions
                {
                    ServerCertificate = certificate,
#pragma warning disable SYSLIB0039 // Mono's SmtpClient offers TLS 1.0 only.
                    EnabledSslProtocols = System.Security.Authentication.SslProtocols.Tls | System.Security.Authentication.SslProtocols.Tls11 | System.Security.Authentication.SslProtocols.Tls12,
#pragma warning restore SYSLIB0039
                });
                stream = ssl; secure = true;
                reader = new StreamReader(stream, Encoding.ASCII);
                writer = new StreamWriter(stream, Encoding.ASCII) { NewLine = "\r\n", AutoFlush = true };
                break;
            case "AUTH":
                if (!secure) { await writer.WriteLineAsync("530 Must issue a STARTTLS command first"); break; }
                var parts = line.Split(' ');
                if (parts[1].ToUpperInvariant() == "LOGIN")
                {
                    if (parts.Length < 3) { await writer.WriteLineAsync("334 VXNlcm5hbWU6"); await reader.ReadLineAsync(); }
                    await writer.WriteLineAsync("334 UGFzc3dvcmQ6");
                    await reader.ReadLineAsync();
                }
                else if (parts.Length < 3) { await writer.WriteLineAsync("334 "); await reader.ReadLineAsync(); }
                // The credentials are read and thrown away, so any login succeeds once TLS is up,
                // whereas Office 365 rejects wrong credentials.
                authenticated = true;
                await writer.WriteLineAsync("235 Authentication successful");
                break;
            case "MAIL":
                await writer.WriteLineAsync(authenticated ? "250 OK" : "530 Authentication required");
                to.Clear();
                break;
            case "RCPT":
                to.Add(line.Substring(line.IndexOf(':') + 1).Trim(' ', '<', '>'));
                await writer.WriteLineAsync("250 OK");
                break;
            case "DATA":
                await writer.WriteLineAsync("354 End data with <CR><LF>.<CR><LF>");
                var data = new StringBuilder();
                while (await reader.ReadLineAsync() is string d && d != ".") data.Append(d.StartsWith("..") ? d.Substring(1) : d).Append("\r\n");
                File.WriteAllText(NextFile("smtp", "eml"), data.ToString());
                await writer.WriteLineAsync("250 OK queued");
                break;
            case "QUIT":
                await writer.WriteLineAsync("221 Bye");
                return;
            default:
                await writer.WriteLineAsync(verb == "RSET" || verb == "NOOP" ? "250 OK" : "502 Command not implemented");
                break;
        }
    }
}
