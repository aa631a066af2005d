namespace NorroVio
{
    using System;
    using System.Windows.Forms;
    using Microsoft.VisualBasic;
    using Microsoft.VisualBasic.CompilerServices;
    using System.IO;
    using MineVel;
    using System.Reflection;
    using QuadeLix;
    using System.Threading;

    [DesignerGenerated()]
    public partial class frmMain : System.Windows.Forms.Form
    {
        //------- constants -------

        private const string EXT_SPEX = ".spex";
        private const string EXT_SPEC = ".spec";
        private const string EXT_OS_SPEC = ".stdspec";
        private const string EXT_ES_SPEC = ".esspec";
        private const string EXT_ES_OS_SPEC = ".esstdspec";
        private const string EXT_L_SPEC = ".lspec";
        private const string EXT_L_OS_SPEC = ".lstdspec";
        private const string EXT_SCHED_SDL = ".sdl";

        //-------------   member variables   -----------
        private bool m_bErrorShutDown;

        //-------------   form methods   ------------------
        public frmMain()
        {

            Load += new EventHandler(this.frmMain_Load);
            FormClosing += new FormClosingEventHandler(this.frmMain_FormClosing);
            m_bErrorShutDown = false;

            try
            {

                //setup exception handling
                AppDomain.CurrentDomain.UnhandledException += new UnhandledExceptionEventHandler(this.UnhandledExceptionHandler);

                Application.ThreadException += new ThreadExceptionEventHandler(this.ThreadExceptionHandler);

                //This call is required by the Windows Form Designer.
                InitializeComponent();

                //place the form where it was last placed
                AnnotationControl1.GetWindowSize();

                //if they used -ResetTan then reset the TANDateTime to the past and exit
                if (My.MyProject.Application.CommandLineArgs.Count > 0)
                {
                    if (My.MyProject.Application.CommandLineArgs[0] == "-ResetTan")
                    {
                        AnnotationControl1.ResetTanFileDate();
                        return;
                    }
                }

                //if an annotation file was passed on the command line or we are
                //loading up to replace the previously opened file then make sure
                //it is an annotation file and load it up.
                string strCFile = "";
                foreach (string strArg in My.MyProject.Application.CommandLineArgs)
                    strCFile = strCFile + strArg + " ";

                strCFile = strCFile.TrimEnd(' ');

                if (My.MyProject.Computer.FileSystem.FileExists(strCFile))
                {
                    FileInfo objFile = new FileInfo(strCFile);

                    switch (objFile.Extension)
                    {
                        case EXT_SPEX:
                        case EXT_SPEC:
                        case EXT_OS_SPEC:
                        case EXT_ES_SPEC:
                        case EXT_ES_OS_SPEC:
                        case EXT_L_SPEC:
                        case EXT_L_OS_SPEC:
                        case EXT_SCHED_SDL:
                            {
                                AnnotationControl1.OpenFile(strCFile);
                                break;
                            }

                        default:
                            {
                                break;
                            }
                    }
                }
                return;
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                 //need to shut down because of error
                MessageBox.Show("There has been an error. The application will not run.\r\n\r\n" + exc.Message, "Annotator", MessageBoxButtons.OK, MessageBoxIcon.Hand);
                m_bErrorShutDown = true;
                ProjectData.ClearProjectError();
            }
        }

        private void AnnotationControl1_NewTitle(string strTitleAddition)
        {
            if ((strTitleAddition == ""))
            {
                Text = "Annotator - a Fabrikam Tool";
            }
            else
            {
                Text = strTitleAddition + " - Annotator - a Fabrikam Tool";
            }
        }

        private void UnhandledExceptionHandler(object sender, UnhandledExceptionEventArgs e)
        {

            //display the exception
            HandleError((Exception)e.ExceptionObject);

        }

        private void ThreadExceptionHandler(object sender, ThreadExceptionEventArgs e)
        {

            //display the exception
            HandleError(e.Exception);

        }

        private void HandleError(Exception objException)
        {

            //display the exception and exit the application
            try
            {
                (new frmCrashReport(objException, Assembly.GetExecutingAssembly().GetName().Version.ToString(), "Annotator")).ShowDialog(this);
            }
            catch (Exception exc)
            {
                ProjectData.SetProjectError(exc);
                //forget this
                ProjectData.ClearProjectError();
            }

            Application.Exit();

        }

        private void frmMain_Load(object sender, EventArgs e)
        {

            //if an error occurred, we shut down
            if (m_bErrorShutDown)
            {
                Close();
            }

            AnnotationControl1.InitForStandAlone();

        }

        private void frmMain_FormClosing(object sender, FormClosingEventArgs e)
        {

            //save the current size and position
            AnnotationControl1.SetWindowSize();

        }

    }
}
