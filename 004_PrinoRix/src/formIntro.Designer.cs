namespace PrinoRix
{
    partial class formIntro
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

        #region Windows フォーム デザイナーで生成されたコード

        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.picIntro = new System.Windows.Forms.PictureBox();
            this.timer1 = new System.Windows.Forms.Timer(this.components);
            ((System.ComponentModel.ISupportInitialize)(this.picIntro)).BeginInit();
            this.SuspendLayout();
            // 
            // picIntro
            // 
            this.picIntro.Dock = System.Windows.Forms.DockStyle.Fill;
            this.picIntro.Name = "picIntro";
            this.picIntro.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom;
            this.picIntro.TabIndex = 0;
            this.picIntro.TabStop = false;
            // 
            // timer1
            // 
            this.timer1.Interval = 2000;
            this.timer1.Tick += new System.EventHandler(this.timer1_Tick);
            // 
            // formIntro
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 12F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(320, 160);
            this.Controls.Add(this.picIntro);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.None;
            this.Name = "formIntro";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "formIntro";
            this.Load += new System.EventHandler(this.formIntro_Load);
            ((System.ComponentModel.ISupportInitialize)(this.picIntro)).EndInit();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.PictureBox picIntro;
        private System.Windows.Forms.Timer timer1;
    }
}
