namespace CsLib
{
    partial class StatusControl
    {
        private System.ComponentModel.IContainer components = null;

        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(StatusControl));
            this.lblCaption = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblCaption
            // 
            resources.ApplyResources(this.lblCaption, "lblCaption");
            this.lblCaption.Name = "lblCaption";
            // 
            // StatusControl
            // 
            resources.ApplyResources(this, "$this");
            this.Controls.Add(this.lblCaption);
            this.Name = "StatusControl";
            this.ResumeLayout(false);
        }

        private System.Windows.Forms.Label lblCaption;
    }
}
