// Stand-in for the MimeMapping package, which is not served here: it hands the look-up on to
// the framework's own System.Web.MimeMapping table.
namespace MimeMapping
{
    public static class MimeUtility
    {
        public static string GetMimeMapping(string fileName) => System.Web.MimeMapping.GetMimeMapping(fileName);
    }
}
