namespace PrisaNex.My
{
    using Microsoft.VisualBasic.ApplicationServices;

    // The parts of Visual Basic's My namespace that the program calls; C# does not generate them.
    internal sealed class MyApplication : WindowsFormsApplicationBase
    {
        internal MyApplication()
        {
            SaveMySettingsOnExit = true;
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }

        protected override void OnCreateMainForm()
        {
            MainForm = new frmMain();
        }
    }

    internal static class MyProject
    {
        internal static readonly MyApplication Application = new MyApplication();
    }

    internal static class MySettingsProperty
    {
        internal static MySettings Settings
        {
            get { return MySettings.Default; }
        }
    }
}

namespace PrisaNex
{
    internal static class Program
    {
        [System.STAThread]
        private static void Main(string[] args)
        {
            My.MyProject.Application.Run(args);
        }
    }
}
