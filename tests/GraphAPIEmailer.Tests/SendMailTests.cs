using System.Collections.Generic;
using System.Threading.Tasks;
using Xunit;
using Emailer = GraphAPIEmailer.GraphAPIEmailer;

// 006 as SydaNo calls it, with no sign-in server to reach: the failures come back as ReturnCode
// and LogMessages, never as exceptions.
public class SendMailTests
{
    [Fact]
    public async Task AnUnreadableAttachmentFailsTheSendWithItsLog()
    {
        Emailer.ClearLog();
        var code = await Emailer.SendMail("Subject", "HTML", "<p>x</p>", "helpdesk@raltetia.example",
            new List<string> { "notifications@raltetia.example" }, null, new List<string> { "/no/such/file.docx" });
        Assert.Equal(-1, code);
        Assert.Contains("Erroring SendMail", Emailer.LogMessages);
    }

    [Fact]
    public async Task ANullContentTypeFailsTheSend()
    {
        Emailer.ClearLog();
        Assert.Equal(-1, await Emailer.SendMail("Subject", null, "x", "helpdesk@raltetia.example", new List<string> { "a@b.example" }));
    }
}
