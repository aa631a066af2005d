namespace NorroVio
{
    using System.Windows.Forms;
    using System.ComponentModel;
    using System.Diagnostics;
    using System.Drawing;
    using System.Runtime.CompilerServices;
    using MineVel;

    public partial class frmMain : Form
    {
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing)
        {
            try
            {
                // components stays null unless the designer adds container components; only
                // managed children are disposed when disposing.
                if (disposing && components != null)
                {
                    components.Dispose();
                }
            }
            finally
            {
                base.Dispose(disposing);
            }
        }

        private IContainer components;

        [DebuggerStepThrough()]
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.AnnotationControl1 = new MineVel.ucAnnotationControl();
            this.SuspendLayout();
            // 
            // AnnotationControl1
            // 
            this.AnnotationControl1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.AnnotationControl1.Location = new System.Drawing.Point(0, 0);
            this.AnnotationControl1.Name = "AnnotationControl1";
            this.AnnotationControl1.Size = new System.Drawing.Size(503, 513);
            this.AnnotationControl1.TabIndex = 0;
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(503, 513);
            this.Controls.Add(this.AnnotationControl1);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(450, 515);
            this.Name = "frmMain";
            this.Text = "Annotator - a Fabrikam Tool";
            this.ResumeLayout(false);

        }

        private ucAnnotationControl _AnnotationControl1;
        /// <summary>
        /// Setting this property moves the NewTitle handler from the old control to the new one, so
        /// the window title follows whichever control is current. Removing with a freshly built
        /// delegate works because delegates to the same method on the same form compare equal.
        /// </summary>
        internal virtual ucAnnotationControl AnnotationControl1
        {
            get
            {
                return _AnnotationControl1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set
            {
                ucAnnotationControl.NewTitleEventHandler NewTitleEventHandler = new ucAnnotationControl.NewTitleEventHandler(AnnotationControl1_NewTitle);
                if (_AnnotationControl1 != null)
                {
                    _AnnotationControl1.NewTitle -= NewTitleEventHandler;
                }
                _AnnotationControl1 = value;
                if (_AnnotationControl1 != null)
                {
                    _AnnotationControl1.NewTitle += NewTitleEventHandler;
                }
            }
        }
    }
}
