// Stand-in for the Chilkat library (licensed, not served here), called members only.
// Global.UnlockBundle always refuses, and SFtp refuses every call while the library is not
// unlocked, as the real library does; SshKey reads the key file.
using System.IO;

namespace Chilkat
{
    /// <summary>
    /// Imitates the Chilkat unlock, key and SFTP calls; FromPuttyPrivateKey checks only the PuTTY
    /// header prefix instead of parsing the key as Chilkat does, and since Unlocked is never set
    /// true, OpenFile always returns null.
    /// </summary>
    public class Global
    {
        internal static bool Unlocked;
        public string LastErrorText { get; private set; } = "";

        public bool UnlockBundle(string unlockCode)
        {
            LastErrorText = "UnlockBundle: the unlock code was refused; no licence is available.";
            return Unlocked = false;
        }
    }

    public class SshKey
    {
        string text;
        public string LastErrorText { get; private set; } = "";

        public string LoadText(string path)
        {
            try { return File.ReadAllText(path); }
            catch (IOException e) { LastErrorText = e.Message; return ""; }
        }

        public bool FromPuttyPrivateKey(string keyText)
        {
            if (keyText != null && keyText.StartsWith("PuTTY-User-Key-File-")) { text = keyText; return true; }
            LastErrorText = "FromPuttyPrivateKey: not a PuTTY private key.";
            return false;
        }
    }

    public class SFtp
    {
        public int ConnectTimeoutMs { get; set; }
        public int IdleTimeoutMs { get; set; }
        public string LastErrorText { get; private set; } = "";
        public bool LastMethodSuccess { get; private set; }

        bool Refuse(string method)
        {
            LastMethodSuccess = Global.Unlocked;
            if (!LastMethodSuccess) LastErrorText = method + ": the component is not unlocked; UnlockBundle must succeed first.";
            return LastMethodSuccess;
        }

        public bool Connect(string hostname, int port) => Refuse("Connect");
        public bool AuthenticatePk(string username, SshKey key) => Refuse("AuthenticatePk");
        public bool InitializeSftp() => Refuse("InitializeSftp");
        public string OpenFile(string path, string access, string createDisposition) => Refuse("OpenFile") ? path : null;
        public bool UploadFile(string handle, string localPath) => Refuse("UploadFile");
        public bool CloseHandle(string handle) => Refuse("CloseHandle");
    }
}
