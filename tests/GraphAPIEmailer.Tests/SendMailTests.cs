/*
 * Calls the emailer against the local Graph server and checks the outcome through the return code,
 * the static LogMessages list and the JSON files that server writes under the MAIL_OUT folder. The
 * last test runs the send in a separate application domain whose configuration file is
 * none.config.
 */
using System;
using System.Collections.Generic;
using System.IO;
using System.Linq;
using System.Threading.Tasks;
using Xunit;
using Emailer = GraphAPIEmailer.GraphAPIEmailer;

// 006 as SydaNo calls it, against the Graph stand-in: failures come back as -1 with the log.
public class SendMailTests
{
    static List<string> To(string address) => new List<string> { address };

    [Fact]
    public async Task SendsTheMailWithItsAttachment()
    {
        var attachment = Path.GetTempFileName();
        File.WriteAllText(attachment, "report");
        // A fresh GUID makes the subject unique, so Single finds just this run's file among all
        // earlier mail in the MAIL_OUT folder.
        var subject = "006 SendMail " + Guid.NewGuid();
        Assert.Equal(0, await Emailer.SendMail(subject, "HTML", "<p>x</p>", "helpdesk@raltetia.example", To("a@client.example"), To("b@client.example"), To(attachment)));
        var mail = Directory.GetFiles(Environment.GetEnvironmentVariable("MAIL_OUT"), "*-graph.json").Select(File.ReadAllText).Single(m => m.Contains(subject));
        Assert.Contains("\"contentBytes\":\"cmVwb3J0\"", mail);
        Assert.Contains("b@client.example", mail);
    }

    [Fact]
    public async Task ARefusedOrUnbuildableSendReturnsMinusOneWithTheLog()
    {
        Assert.Equal(-1, await Emailer.SendMail("Refused", "HTML", "x", "helpdesk@raltetia.example", To("not-an-address")));
        Assert.Contains("Erroring SendMail", Emailer.LogMessages);
        Assert.Equal(-1, await Emailer.SendMail("Subject", "HTML", "x", "helpdesk@raltetia.example", To("a@client.example"), null, To("/no/such/file.docx")));
    }

    [Fact]
    public void WithoutItsCredentialsTheSendIsNotReportedAsDone()
    {
        // A domain whose configuration holds no Azure settings: the client cannot be built.
        var domain = AppDomain.CreateDomain("no credentials", null, new AppDomainSetup { ApplicationBase = AppDomain.CurrentDomain.BaseDirectory, ConfigurationFile = "none.config" });
        // The send and its blocking wait both run inside the new domain, and the int code comes
        // back through SetData and GetData; AppDomain.CreateDomain needs .NET Framework or Mono,
        // as .NET Core throws PlatformNotSupportedException.
        domain.DoCallBack(() => AppDomain.CurrentDomain.SetData("code", Emailer.SendMail("S", "HTML", "x", "helpdesk@raltetia.example", To("a@client.example")).Result));
        Assert.Equal(-1, domain.GetData("code"));
        AppDomain.Unload(domain);
    }
}
