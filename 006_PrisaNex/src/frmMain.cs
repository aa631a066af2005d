/*
 * Hosts a document viewer control in the application's main window and connects it to user
 * settings, the command line, global error handling and online update results. Construction hooks
 * the form's closing and shown events plus process-wide exception handlers, builds the controls,
 * then applies saved window geometry. Once the form is shown, the command-line arguments are read
 * and turned into calls to open, print, create or show about information through the viewer. On
 * closing, the viewer is shut down, the global handlers are removed and the window geometry is
 * written back to settings when this window owns it. Any unhandled exception ends up in a modal
 * crash report, after which the application ends.
 */
using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using QuadeLix;
using RALLEDOR;
using System;
using System.Reflection;
using System.Runtime.CompilerServices;
using System.Threading;
using System.Windows.Forms;

namespace PrisaNex {
    public partial class frmMain {
        
        /// <summary>
        /// When true, geometry is restored from settings at start and saved back on close;
        /// secondary windows pass false so they never overwrite the main window's stored values.
        /// </summary>
        private bool m_bSaveWindowInfo;
        /// <summary>
        /// Held as an object and compared through the Visual Basic runtime; only when it is true
        /// does a "none available" update result produce a message.
        /// </summary>
        private object m_boolCheckUpdates;
        private QuadeLix.clsQUAVOVEXOnlineUpdates _m_objOnlineUpdates;
        
        private QuadeLix.clsQUAVOVEXOnlineUpdates m_objOnlineUpdates {
            get {
                return this._m_objOnlineUpdates;
            }
            // The setter detaches the handler from the old instance before attaching it to the new
            // one, so replacing or clearing the object leaves at most one subscription; removal
            // works because delegates with the same target and method compare equal.
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                clsQUAVOVEXOnlineUpdates.GetVersionsCompletedEventHandler handler = new clsQUAVOVEXOnlineUpdates.GetVersionsCompletedEventHandler(this.m_objOnlineUpdates_GetVersionsCompleted);
                if ((this._m_objOnlineUpdates != null)) {
                    this._m_objOnlineUpdates.GetVersionsCompleted -= handler;
                }
                this._m_objOnlineUpdates = value;
                if ((this._m_objOnlineUpdates != null)) {
                    this._m_objOnlineUpdates.GetVersionsCompleted += handler;
                }
            }
        }
        
        public frmMain() {
            FormClosing += new FormClosingEventHandler(this.frmMain_FormClosing);
            Shown += new EventHandler(this.frmMain_Shown);
            m_boolCheckUpdates = false;
            // Both global handlers are removed again in frmMain_FormClosing.
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(UnhandledExceptionHandler);
            Application.ThreadException += new ThreadExceptionEventHandler(ThreadExceptionHandler);
            InitializeComponent();
            // Must run after InitializeComponent, because it overrides the size and start position
            // the designer code sets.
            InitialiseCustom(true);
        }
        
        /// <summary>
        /// Passing false is how windows opened for files inside zip archives avoid touching stored
        /// geometry.
        /// </summary>
        public frmMain(bool bSaveWindowInfo) {
            FormClosing += new FormClosingEventHandler(this.frmMain_FormClosing);
            Shown += new EventHandler(this.frmMain_Shown);
            m_boolCheckUpdates = false;
            AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(UnhandledExceptionHandler);
            Application.ThreadException += new ThreadExceptionEventHandler(ThreadExceptionHandler);
            InitializeComponent();
            InitialiseCustom(bSaveWindowInfo);
        }
        
        public void InitialiseCustom(bool bSaveWindowInfo) {
            this.m_bSaveWindowInfo = bSaveWindowInfo;
            if (this.m_bSaveWindowInfo) {
                // The stored default location is "0, 0", which equals Point.Empty, so until a
                // location has been saved Windows chooses the placement; a window actually saved
                // at (0, 0) is also placed by Windows.
                if ((PrisaNex.My.MySettingsProperty.Settings.WindowLocation == System.Drawing.Point.Empty)) {
                    base.StartPosition = System.Windows.Forms.FormStartPosition.WindowsDefaultLocation;
                } else {
                    base.StartPosition = System.Windows.Forms.FormStartPosition.Manual;
                    base.Location = PrisaNex.My.MySettingsProperty.Settings.WindowLocation;
                }
                // The default 640x480 is below the designer's 640x510 minimum, so the form
                // enforces a height of at least 510.
                base.Size = PrisaNex.My.MySettingsProperty.Settings.WindowSize;
                base.WindowState = PrisaNex.My.MySettingsProperty.Settings.WindowState;
            } else {
                // Secondary windows reuse the stored size but ignore the stored location and
                // state.
                base.StartPosition = FormStartPosition.WindowsDefaultLocation;
                base.Size = PrisaNex.My.MySettingsProperty.Settings.WindowSize;
            }
        }
        
        public void NewDocument() {
            this.UcDocumentViewer1.NewDocument();
        }
        
        /// <summary>
        /// Failures are caught and shown as a message instead of reaching the crash handler; the
        /// project-error calls keep the Visual Basic Err object in step with the catch.
        /// </summary>
        public void OpenDocument(string strFileName) {
            try {
                this.UcDocumentViewer1.PreviewDocument(strFileName);
            } catch (Exception exc) {
                ProjectData.SetProjectError(exc);
                MessageBox.Show("It has not been possible to open this document.", "Viewer", MessageBoxButtons.OK, MessageBoxIcon.Asterisk);
                ProjectData.ClearProjectError();
            }
        }
        
        public void OpenAndPrintDocument(string strFileName) {
            this.UcDocumentViewer1.PreviewDocument(strFileName);
            // Loading continues in the background, so messages are pumped until the viewer is
            // idle; publishing earlier would act on a document that is not fully loaded. The loop
            // spins without sleeping while it waits.
            while (this.UcDocumentViewer1.ViewerIsBusyInBackground) {
                Application.DoEvents();
            }
            this.UcDocumentViewer1.PublishDocument();
        }
        
        public void About() {
            this.UcDocumentViewer1.ShowAbout();
        }
        
        private void frmMain_FormClosing(object sender, FormClosingEventArgs e) {
            this.UcDocumentViewer1.CloseViewer();
            AppDomain.CurrentDomain.UnhandledException -= new UnhandledExceptionEventHandler(UnhandledExceptionHandler);
            Application.ThreadException -= new ThreadExceptionEventHandler(ThreadExceptionHandler);
            if (this.m_bSaveWindowInfo) {
                // When maximized, only the state is stored, so the last normal size and location
                // are kept and un-maximizing later returns to them; when minimized nothing is
                // updated, but the settings are still saved.
                if ((WindowState == System.Windows.Forms.FormWindowState.Maximized)) {
                    PrisaNex.My.MySettingsProperty.Settings.WindowState = WindowState;
                } else if ((WindowState == FormWindowState.Normal)) {
                    PrisaNex.My.MySettingsProperty.Settings.WindowSize = Size;
                    PrisaNex.My.MySettingsProperty.Settings.WindowLocation = Location;
                    PrisaNex.My.MySettingsProperty.Settings.WindowState = WindowState;
                }
                PrisaNex.My.MySettingsProperty.Settings.Save();
            }
        }
        
        private void frmMain_Shown(object sender, EventArgs e) {
            // Runs in Shown rather than the constructor so that documents and dialogs open over a
            // visible window.
            ParseCommandLineArguments(Environment.GetCommandLineArgs());
        }
        
        /// <summary>
        /// Element 0 is the program path. Each switch is matched case-insensitively, and -o and -p
        /// are ignored when no value follows. With ["app", "-o", "a.pdf"], index 1 opens a.pdf and
        /// index 2 matches nothing because the fallback requires exactly two elements. With ["app",
        /// "a.pdf"], the fallback opens a.pdf.
        /// </summary>
        private void ParseCommandLineArguments(string[] objArguments) {
            int intArgumentsCount = objArguments.Length;
            int intArgument;
            for (intArgument = 0; (intArgument <= (intArgumentsCount - 1)); intArgument = (intArgument + 1)) {
                string strArgument = objArguments[intArgument];
                if ((string.Compare(strArgument, "-o", true) == 0) && ((intArgument + 1) < objArguments.Length)) {
                    this.OpenDocument(objArguments[(intArgument + 1)]);
                } else if ((string.Compare(strArgument, "-p", true) == 0) && ((intArgument + 1) < objArguments.Length)) {
                    this.OpenAndPrintDocument(objArguments[(intArgument + 1)]);
                } else if ((string.Compare(strArgument, "-n", true) == 0)) {
                    this.NewDocument();
                } else if ((string.Compare(strArgument, "-a", true) == 0)) {
                    this.About();
                } else if ((string.Compare(strArgument, "\\an", true) == 0)) {
                    if ((objArguments.Length > 2)) {
                        string strFileName = objArguments[2];
                        strFileName = strFileName.Replace("||", " ");
                        this.OpenDocument(strFileName);
                        return;
                    }
                } else if ((objArguments.Length == 2) && (intArgument == 1)) {
                    this.OpenDocument(objArguments[1]);
                }
            }
        }
        
        private void UcDocumentViewer1_ExitButtonClicked(object sender, EventArgs e) {
            this.Close();
        }
        
        private void UcDocumentViewer1_ViewFileFromZipArchive(object sender, string strFileName) {
            // False keeps this window's closing from overwriting the main window's saved geometry.
            PrisaNex.frmMain objViewer = new PrisaNex.frmMain(false);
            objViewer.Show();
            objViewer.OpenDocument(strFileName);
        }
        
        /// <summary>
        /// The update result arrives as an integer: "unknown" always shows a message, "none" shows
        /// one only when m_boolCheckUpdates is true, and "available" opens the update window.
        /// </summary>
        private void m_objOnlineUpdates_GetVersionsCompleted() {
            switch (m_objOnlineUpdates.SoftwareUpdateAvailable) {
                case (int)clsQUAVOVEXOnlineUpdates.enUpdate.Unknown:
                    Microsoft.VisualBasic.Interaction.MsgBox("Update information not available");
                    break;
                case (int)clsQUAVOVEXOnlineUpdates.enUpdate.None:
                    if (Conversions.ToBoolean(Operators.ConditionalCompareObjectEqual(m_boolCheckUpdates, true, false))) {
                        Microsoft.VisualBasic.Interaction.MsgBox("Your software is currently upto date");
                    }
                    break;
                case (int)clsQUAVOVEXOnlineUpdates.enUpdate.Available:
                    string strInfoURL = string.Format("{0}?Product={1}&Version={2}&KeyString={3}", m_objOnlineUpdates.InfoURL, "PrisaNex", PrisaNex.My.MyProject.Application.Info.Version, QuadeLix.modCommon.GetVolumeSerial(""));
                    new QuadeLix.frmUpdateWindow(m_objOnlineUpdates).Show();
                    break;
            }
        }
        
        private void UnhandledExceptionHandler(object sender, UnhandledExceptionEventArgs e) {
            this.HandleError(((Exception)(e.ExceptionObject)));
        }
        
        private void ThreadExceptionHandler(object sender, ThreadExceptionEventArgs e) {
            this.HandleError(e.Exception);
        }
        
        [MethodImpl(((MethodImplOptions.NoOptimization | MethodImplOptions.NoInlining)))]
        private void HandleError(Exception objException) {
            // The crash report is modal and owned by this form; the application ends only after it
            // is closed.
            new QuadeLix.frmCrashReport(objException, Assembly.GetExecutingAssembly().GetName().Version.ToString(), "Viewer").ShowDialog(this);
            ProjectData.EndApp();
        }
    }
}
