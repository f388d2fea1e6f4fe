// Stand-in for the Windows Installer enums and exception of Microsoft.Deployment.WindowsInstaller,
// with the values of the Windows Installer API (INSTALLUILEVEL, INSTALLMESSAGE, IDOK...).
using System;

namespace Microsoft.Deployment.WindowsInstaller
{
    [Flags]
    public enum InstallUIOptions
    {
        Full = 5,
        SourceResolutionOnly = 0x100
    }

    public enum InstallMessage
    {
        FatalExit = 0x00000000,
        Error = 0x01000000,
        Warning = 0x02000000,
        ActionStart = 0x08000000,
        ActionData = 0x09000000,
        Progress = 0x0A000000,
        CommonData = 0x0B000000
    }

    public enum MessageResult
    {
        None = 0,
        OK = 1,
        Cancel = 2,
        Abort = 3,
        Retry = 4,
        Ignore = 5,
        Yes = 6,
        No = 7
    }

    public class InstallCanceledException : Exception
    {
        public InstallCanceledException() : base("The installation was canceled by the user.")
        {
        }
    }
}
