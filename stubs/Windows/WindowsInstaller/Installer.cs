// Stands in for the Windows Installer automation object "WindowsInstaller.Installer" (a COM object on Windows;
// COM is not available here). Mono's CreateObject finds this class by its ProgId in the program folder.
// The installer on this machine is this stand-in: Version answers its own file version.
using System.Diagnostics;
using System.Runtime.InteropServices;

namespace WindowsInstaller
{
    [ProgId("WindowsInstaller.Installer")]
    [ComVisible(true)]
    public class Installer
    {
        public string Version
        {
            get { return FileVersionInfo.GetVersionInfo(typeof(Installer).Assembly.Location).FileVersion; }
        }
    }
}
