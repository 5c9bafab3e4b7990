/*
 * Starts the application through the Visual Basic application framework: Main runs the one shared
 * MyApplication, which makes Form1 the main form and ends the program when it closes.
 */
using System;
using Microsoft.VisualBasic.ApplicationServices;

namespace FREEVPN.My
{
    internal partial class MyApplication : WindowsFormsApplicationBase
    {
        public MyApplication() : base(AuthenticationMode.Windows)
        {
            // A second launch does not open another window; its arguments go to the running
            // instance instead.
            IsSingleInstance = true;
            EnableVisualStyles = true;
            SaveMySettingsOnExit = true;
            ShutdownStyle = ShutdownMode.AfterMainFormCloses;
        }

        [STAThread]
        internal static void Main(string[] args)
        {
            MyProject.Application.Run(args);
        }

        protected override void OnCreateMainForm()
        {
            MainForm = new Form1();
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
