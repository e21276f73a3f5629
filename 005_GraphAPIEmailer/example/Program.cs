// Example: sends a mail with one attachment and prints the return code and LogMessages.
//   usage: Example.exe <send from> <to> <attachment>
using System;
using System.Collections.Generic;

static class Program
{
    static int Main(string[] args)
    {
        var code = GraphAPIEmailer.GraphAPIEmailer.SendMail("Example mail", "html", "<p>Example body</p>", args[0],
            new List<string> { args[1] }, null, new List<string> { args[2] }).GetAwaiter().GetResult();
        Console.WriteLine("ReturnCode: " + code);
        Console.WriteLine("LogMessages: " + string.Join(" | ", GraphAPIEmailer.GraphAPIEmailer.LogMessages ?? new List<string>()));
        return 0;
    }
}
