using Microsoft.VisualBasic;
using Microsoft.VisualBasic.CompilerServices;
using System.ComponentModel;
using System.Diagnostics;
using System.Drawing;
using System.Runtime.CompilerServices;
using System.Windows.Forms;

namespace PrisaNex {
    [global::Microsoft.VisualBasic.CompilerServices.DesignerGenerated()]
    public partial class frmMain : System.Windows.Forms.Form {
        [DebuggerNonUserCode()]
        protected override void Dispose(bool disposing) {
            try {
                if ((disposing && (this.components != null))) {
                    this.components.Dispose();
                }
            } finally {
                base.Dispose(disposing);
            }
        }
        
        private System.ComponentModel.IContainer components;
        [DebuggerStepThrough()]
        private void InitializeComponent() {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(frmMain));
            this.UcDocumentViewer1 = new RALLEDOR.ucDocumentViewer();
            this.SuspendLayout();
            // 
            // UcDocumentViewer1
            // 
            this.UcDocumentViewer1.AlwaysOnTop = false;
            this.UcDocumentViewer1.Dock = System.Windows.Forms.DockStyle.Fill;
            this.UcDocumentViewer1.ExitMenuVisible = true;
            this.UcDocumentViewer1.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.UcDocumentViewer1.Location = new System.Drawing.Point(0, 0);
            this.UcDocumentViewer1.Name = "UcDocumentViewer1";
            this.UcDocumentViewer1.Pin = false;
            this.UcDocumentViewer1.ReportViewZoom = "100%";
            this.UcDocumentViewer1.Size = new System.Drawing.Size(632, 496);
            this.UcDocumentViewer1.TabIndex = 0;
            // 
            // frmMain
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6.0f, 13.0f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(632, 496);
            this.Controls.Add(this.UcDocumentViewer1);
            this.Font = new System.Drawing.Font("Tahoma", 8.25f, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MinimumSize = new System.Drawing.Size(640, 510);
            this.Name = "frmMain";
            this.Text = "Viewer - an QUAVOVEX Tool";
            this.ResumeLayout(false);

        }
        
        internal virtual RALLEDOR.ucDocumentViewer UcDocumentViewer1 {
            get {
                return this._UcDocumentViewer1;
            }
            [MethodImpl(MethodImplOptions.Synchronized)]
            set {
                RALLEDOR.ucDocumentViewer.ExitButtonClickedEventHandler obj_UcDocumentViewer1_ExitButtonClicked;
                obj_UcDocumentViewer1_ExitButtonClicked = new RALLEDOR.ucDocumentViewer.ExitButtonClickedEventHandler(UcDocumentViewer1_ExitButtonClicked);
                RALLEDOR.ucDocumentViewer.ViewFileFromZipArchiveEventHandler obj_UcDocumentViewer1_ViewFileFromZipArchive;
                obj_UcDocumentViewer1_ViewFileFromZipArchive = new RALLEDOR.ucDocumentViewer.ViewFileFromZipArchiveEventHandler(UcDocumentViewer1_ViewFileFromZipArchive);
                if ((this._UcDocumentViewer1 != null)) {
                    this._UcDocumentViewer1.ExitButtonClicked -= obj_UcDocumentViewer1_ExitButtonClicked;
                    this._UcDocumentViewer1.ViewFileFromZipArchive -= obj_UcDocumentViewer1_ViewFileFromZipArchive;
                }
                this._UcDocumentViewer1 = value;
                if ((this._UcDocumentViewer1 != null)) {
                    this._UcDocumentViewer1.ExitButtonClicked += obj_UcDocumentViewer1_ExitButtonClicked;
                    this._UcDocumentViewer1.ViewFileFromZipArchive += obj_UcDocumentViewer1_ViewFileFromZipArchive;
                }
            }
        }
        
        private RALLEDOR.ucDocumentViewer _UcDocumentViewer1;
    }
}
