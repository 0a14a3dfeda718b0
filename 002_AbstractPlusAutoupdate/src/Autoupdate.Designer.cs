namespace AbstractPlus.Autoupdate
{
    partial class Autoupdate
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
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(Autoupdate));
            this.txtUpdateProgress = new System.Windows.Forms.TextBox();
            this.label1 = new System.Windows.Forms.Label();
            this.btnClose = new System.Windows.Forms.Button();
            this.txtGenericUpdateInfo = new System.Windows.Forms.TextBox();
            this.lblCustomUpdateInfo = new System.Windows.Forms.Label();
            this.lblGenericInfo = new System.Windows.Forms.Label();
            this.txtCustomUpdateInfo = new System.Windows.Forms.TextBox();
            this.grpAutoupdate = new System.Windows.Forms.GroupBox();
            this.txtCurrAppInfo = new System.Windows.Forms.TextBox();
            this.label4 = new System.Windows.Forms.Label();
            this.label2 = new System.Windows.Forms.Label();
            this.grpPackageSource = new System.Windows.Forms.GroupBox();
            this.btnAppyAutoupdate = new System.Windows.Forms.Button();
            this.label5 = new System.Windows.Forms.Label();
            this.txtOfflineUpdatePackageSourcePath = new System.Windows.Forms.TextBox();
            this.btnBrowse = new System.Windows.Forms.Button();
            this.folderBrowserDialog1 = new System.Windows.Forms.FolderBrowserDialog();
            this.btnCheckForMore = new System.Windows.Forms.Button();
            this.btnHelp = new System.Windows.Forms.Button();
            this.grpAutoupdate.SuspendLayout();
            this.grpPackageSource.SuspendLayout();
            this.SuspendLayout();
            // 
            // txtUpdateProgress
            // 
            this.txtUpdateProgress.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtUpdateProgress.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.txtUpdateProgress.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtUpdateProgress.Location = new System.Drawing.Point(14, 390);
            this.txtUpdateProgress.Multiline = true;
            this.txtUpdateProgress.Name = "txtUpdateProgress";
            this.txtUpdateProgress.ReadOnly = true;
            this.txtUpdateProgress.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtUpdateProgress.Size = new System.Drawing.Size(700, 100);
            this.txtUpdateProgress.TabIndex = 1;
            // 
            // label1
            // 
            this.label1.AutoSize = true;
            this.label1.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label1.Location = new System.Drawing.Point(13, 15);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(0, 13);
            this.label1.TabIndex = 2;
            // 
            // btnClose
            // 
            this.btnClose.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Right)));
            this.btnClose.Location = new System.Drawing.Point(670, 657);
            this.btnClose.Name = "btnClose";
            this.btnClose.Size = new System.Drawing.Size(75, 25);
            this.btnClose.TabIndex = 3;
            this.btnClose.Text = "Close";
            this.btnClose.UseVisualStyleBackColor = true;
            this.btnClose.Click += new System.EventHandler(this.btnClose_Click);
            // 
            // txtGenericUpdateInfo
            // 
            this.txtGenericUpdateInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtGenericUpdateInfo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.txtGenericUpdateInfo.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtGenericUpdateInfo.Location = new System.Drawing.Point(14, 126);
            this.txtGenericUpdateInfo.Multiline = true;
            this.txtGenericUpdateInfo.Name = "txtGenericUpdateInfo";
            this.txtGenericUpdateInfo.ReadOnly = true;
            this.txtGenericUpdateInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtGenericUpdateInfo.Size = new System.Drawing.Size(700, 94);
            this.txtGenericUpdateInfo.TabIndex = 4;
            // 
            // lblCustomUpdateInfo
            // 
            this.lblCustomUpdateInfo.AutoSize = true;
            this.lblCustomUpdateInfo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblCustomUpdateInfo.Location = new System.Drawing.Point(11, 232);
            this.lblCustomUpdateInfo.Name = "lblCustomUpdateInfo";
            this.lblCustomUpdateInfo.Size = new System.Drawing.Size(160, 13);
            this.lblCustomUpdateInfo.TabIndex = 5;
            this.lblCustomUpdateInfo.Text = "Custom Update Information";
            // 
            // lblGenericInfo
            // 
            this.lblGenericInfo.AutoSize = true;
            this.lblGenericInfo.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblGenericInfo.Location = new System.Drawing.Point(11, 110);
            this.lblGenericInfo.Name = "lblGenericInfo";
            this.lblGenericInfo.Size = new System.Drawing.Size(163, 13);
            this.lblGenericInfo.TabIndex = 6;
            this.lblGenericInfo.Text = "Generic Update Information";
            // 
            // txtCustomUpdateInfo
            // 
            this.txtCustomUpdateInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtCustomUpdateInfo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.txtCustomUpdateInfo.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtCustomUpdateInfo.Location = new System.Drawing.Point(14, 248);
            this.txtCustomUpdateInfo.Multiline = true;
            this.txtCustomUpdateInfo.Name = "txtCustomUpdateInfo";
            this.txtCustomUpdateInfo.ReadOnly = true;
            this.txtCustomUpdateInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtCustomUpdateInfo.Size = new System.Drawing.Size(700, 91);
            this.txtCustomUpdateInfo.TabIndex = 7;
            // 
            // grpAutoupdate
            // 
            this.grpAutoupdate.Anchor = ((System.Windows.Forms.AnchorStyles)((((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Bottom)
            | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.grpAutoupdate.Controls.Add(this.txtCurrAppInfo);
            this.grpAutoupdate.Controls.Add(this.label4);
            this.grpAutoupdate.Controls.Add(this.txtCustomUpdateInfo);
            this.grpAutoupdate.Controls.Add(this.txtGenericUpdateInfo);
            this.grpAutoupdate.Controls.Add(this.txtUpdateProgress);
            this.grpAutoupdate.Controls.Add(this.label2);
            this.grpAutoupdate.Controls.Add(this.lblGenericInfo);
            this.grpAutoupdate.Controls.Add(this.lblCustomUpdateInfo);
            this.grpAutoupdate.Location = new System.Drawing.Point(14, 126);
            this.grpAutoupdate.Name = "grpAutoupdate";
            this.grpAutoupdate.Size = new System.Drawing.Size(733, 515);
            this.grpAutoupdate.TabIndex = 8;
            this.grpAutoupdate.TabStop = false;
            this.grpAutoupdate.Text = "Abstract Plus Auto-update";
            // 
            // txtCurrAppInfo
            // 
            this.txtCurrAppInfo.Anchor = ((System.Windows.Forms.AnchorStyles)(((System.Windows.Forms.AnchorStyles.Top | System.Windows.Forms.AnchorStyles.Left)
            | System.Windows.Forms.AnchorStyles.Right)));
            this.txtCurrAppInfo.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.txtCurrAppInfo.BorderStyle = System.Windows.Forms.BorderStyle.None;
            this.txtCurrAppInfo.Location = new System.Drawing.Point(14, 53);
            this.txtCurrAppInfo.Multiline = true;
            this.txtCurrAppInfo.Name = "txtCurrAppInfo";
            this.txtCurrAppInfo.ReadOnly = true;
            this.txtCurrAppInfo.ScrollBars = System.Windows.Forms.ScrollBars.Both;
            this.txtCurrAppInfo.Size = new System.Drawing.Size(700, 38);
            this.txtCurrAppInfo.TabIndex = 10;
            // 
            // label4
            // 
            this.label4.AutoSize = true;
            this.label4.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label4.Location = new System.Drawing.Point(11, 364);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(129, 13);
            this.label4.TabIndex = 9;
            this.label4.Text = "Auto-update Progress";
            // 
            // label2
            // 
            this.label2.AutoSize = true;
            this.label2.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label2.Location = new System.Drawing.Point(11, 27);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(148, 13);
            this.label2.TabIndex = 6;
            this.label2.Text = "My Abstract Plus Version";
            // 
            // grpPackageSource
            // 
            this.grpPackageSource.Controls.Add(this.btnAppyAutoupdate);
            this.grpPackageSource.Controls.Add(this.label5);
            this.grpPackageSource.Controls.Add(this.txtOfflineUpdatePackageSourcePath);
            this.grpPackageSource.Controls.Add(this.btnBrowse);
            this.grpPackageSource.Location = new System.Drawing.Point(14, 12);
            this.grpPackageSource.Name = "grpPackageSource";
            this.grpPackageSource.Size = new System.Drawing.Size(731, 95);
            this.grpPackageSource.TabIndex = 23;
            this.grpPackageSource.TabStop = false;
            this.grpPackageSource.Text = "Auto-update Package Source";
            // 
            // btnAppyAutoupdate
            // 
            this.btnAppyAutoupdate.Location = new System.Drawing.Point(594, 46);
            this.btnAppyAutoupdate.Name = "btnAppyAutoupdate";
            this.btnAppyAutoupdate.Size = new System.Drawing.Size(118, 25);
            this.btnAppyAutoupdate.TabIndex = 27;
            this.btnAppyAutoupdate.Text = "Appy Auto-update";
            this.btnAppyAutoupdate.UseVisualStyleBackColor = true;
            this.btnAppyAutoupdate.Click += new System.EventHandler(this.btnAppyAutoupdate_Click);
            // 
            // label5
            // 
            this.label5.AutoSize = true;
            this.label5.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.label5.Location = new System.Drawing.Point(19, 25);
            this.label5.Name = "label5";
            this.label5.Size = new System.Drawing.Size(346, 13);
            this.label5.TabIndex = 26;
            this.label5.Text = "Browse to the folder in which you have saved the Auto-update package";
            // 
            // txtOfflineUpdatePackageSourcePath
            // 
            this.txtOfflineUpdatePackageSourcePath.BackColor = System.Drawing.Color.FromArgb(((int)(((byte)(255)))), ((int)(((byte)(255)))), ((int)(((byte)(192)))));
            this.txtOfflineUpdatePackageSourcePath.Location = new System.Drawing.Point(22, 49);
            this.txtOfflineUpdatePackageSourcePath.Name = "txtOfflineUpdatePackageSourcePath";
            this.txtOfflineUpdatePackageSourcePath.Size = new System.Drawing.Size(467, 20);
            this.txtOfflineUpdatePackageSourcePath.TabIndex = 1;
            // 
            // btnBrowse
            // 
            this.btnBrowse.Location = new System.Drawing.Point(495, 46);
            this.btnBrowse.Name = "btnBrowse";
            this.btnBrowse.Size = new System.Drawing.Size(90, 25);
            this.btnBrowse.TabIndex = 0;
            this.btnBrowse.Text = "Browse";
            this.btnBrowse.UseVisualStyleBackColor = true;
            this.btnBrowse.Click += new System.EventHandler(this.btnBrowse_Click);
            // 
            // btnCheckForMore
            // 
            this.btnCheckForMore.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnCheckForMore.Location = new System.Drawing.Point(70, 657);
            this.btnCheckForMore.Name = "btnCheckForMore";
            this.btnCheckForMore.Size = new System.Drawing.Size(145, 24);
            this.btnCheckForMore.TabIndex = 24;
            this.btnCheckForMore.Text = "Check for more updates";
            this.btnCheckForMore.UseVisualStyleBackColor = true;
            this.btnCheckForMore.Click += new System.EventHandler(this.btnCheckForMore_Click);
            // 
            // btnHelp
            // 
            this.btnHelp.Anchor = ((System.Windows.Forms.AnchorStyles)((System.Windows.Forms.AnchorStyles.Bottom | System.Windows.Forms.AnchorStyles.Left)));
            this.btnHelp.BackgroundImage = global::AbstractPlus.Autoupdate.Properties.Resources.Help32x32;
            this.btnHelp.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom;
            this.btnHelp.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnHelp.Location = new System.Drawing.Point(16, 658);
            this.btnHelp.Name = "btnHelp";
            this.btnHelp.Size = new System.Drawing.Size(30, 30);
            this.btnHelp.TabIndex = 12;
            this.btnHelp.UseVisualStyleBackColor = true;
            this.btnHelp.Click += new System.EventHandler(this.btnHelp_Click);
            // 
            // Autoupdate
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(761, 705);
            this.Controls.Add(this.btnCheckForMore);
            this.Controls.Add(this.grpPackageSource);
            this.Controls.Add(this.btnHelp);
            this.Controls.Add(this.btnClose);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.grpAutoupdate);
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.Name = "Autoupdate";
            this.Text = "Abstract Plus Auto-update";
            this.Load += new System.EventHandler(this.Autoupdate_Load);
            this.grpAutoupdate.ResumeLayout(false);
            this.grpAutoupdate.PerformLayout();
            this.grpPackageSource.ResumeLayout(false);
            this.grpPackageSource.PerformLayout();
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        private System.Windows.Forms.TextBox txtUpdateProgress;
        private System.Windows.Forms.Label label1;
        private System.Windows.Forms.Button btnClose;
        private System.Windows.Forms.TextBox txtGenericUpdateInfo;
        private System.Windows.Forms.Label lblCustomUpdateInfo;
        private System.Windows.Forms.Label lblGenericInfo;
        private System.Windows.Forms.TextBox txtCustomUpdateInfo;
        private System.Windows.Forms.GroupBox grpAutoupdate;
        private System.Windows.Forms.Label label4;
        internal System.Windows.Forms.Button btnHelp;
        private System.Windows.Forms.GroupBox grpPackageSource;
        private System.Windows.Forms.Label label5;
        private System.Windows.Forms.TextBox txtOfflineUpdatePackageSourcePath;
        private System.Windows.Forms.Button btnBrowse;
        private System.Windows.Forms.Button btnAppyAutoupdate;
        private System.Windows.Forms.FolderBrowserDialog folderBrowserDialog1;
        private System.Windows.Forms.TextBox txtCurrAppInfo;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btnCheckForMore;
    }
}
