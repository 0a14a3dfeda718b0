/*
 * Defines a fixed login dialog with user ID, password and domain boxes and OK and Cancel buttons,
 * and each button's DialogResult closes a modally shown form with OK or Cancel. The form has no
 * event handlers, so callers read the typed values from the internal text box fields. The domain
 * is forced to upper case and limited to 10 characters, and the password is masked.
 */
using System.Windows.Forms;

namespace AbstractPlus.Autoupdate
{
    public class LoginAS : System.Windows.Forms.Form
    {
        public LoginAS()
        {
            this.InitializeComponent();
        }

        //Form overrides dispose to clean up the component list.
        protected override void Dispose(bool disposing)
        {
            if (disposing)
            {
                if (components != null)
                {
                    components.Dispose();
                }
            }
            base.Dispose(disposing);
        }

        #region  WinForms Designer

        //Required by the WinForms Designer
        private System.ComponentModel.IContainer components;
            internal TextBox txtDomain;
            internal ToolTip ToolTips;
            internal Label Label1;
            internal Label lblPassword;
            internal TextBox txtUserID;
            internal TextBox txtPassword;
            internal Label lblUsername;
            internal Label Label2;
            internal Button btnCancel;
            internal Button btnOK;

        // Required by the WinForms designer
        private void InitializeComponent()
        {
            this.components = new System.ComponentModel.Container();
            this.txtDomain = new TextBox();
            this.Label1 = new Label();
            this.lblPassword = new Label();
            this.txtUserID = new TextBox();
            this.ToolTips = new ToolTip(this.components);
            this.txtPassword = new TextBox();
            this.lblUsername = new Label();
            this.Label2 = new Label();
            this.btnCancel = new Button();
            this.btnOK = new Button();
            this.SuspendLayout();
            //
            //txtDomain
            //
            this.txtDomain.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.txtDomain.CharacterCasing = System.Windows.Forms.CharacterCasing.Upper;
            this.txtDomain.Location = new System.Drawing.Point(71, 107);
            this.txtDomain.MaxLength = 10;
            this.txtDomain.Name = "txtDomain";
            this.txtDomain.Size = new System.Drawing.Size(212, 20);
            this.txtDomain.TabIndex = 38;
            this.ToolTips.SetToolTip(this.txtDomain, "UserName is 5 - 10 Characters.");
            //
            //Label1
            //
            this.Label1.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.Label1.Location = new System.Drawing.Point(12, 22);
            this.Label1.Name = "Label1";
            this.Label1.Size = new System.Drawing.Size(386, 15);
            this.Label1.TabIndex = 43;
            this.Label1.Text = "Use the user id and password for the user who has privilege to write in the folde" +
            "r";
            this.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //lblPassword
            //
            this.lblPassword.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblPassword.Location = new System.Drawing.Point(12, 81);
            this.lblPassword.Name = "lblPassword";
            this.lblPassword.Size = new System.Drawing.Size(53, 15);
            this.lblPassword.TabIndex = 42;
            this.lblPassword.Text = "Password";
            this.lblPassword.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //txtUserID
            //
            this.txtUserID.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.txtUserID.Location = new System.Drawing.Point(71, 53);
            this.txtUserID.MaxLength = 100;
            this.txtUserID.Name = "txtUserID";
            this.txtUserID.Size = new System.Drawing.Size(212, 20);
            this.txtUserID.TabIndex = 36;
            this.ToolTips.SetToolTip(this.txtUserID, "UserName is 5 - 10 Characters.");
            this.ToolTips.AutomaticDelay = 10;
            this.ToolTips.AutoPopDelay = 10000;
            this.ToolTips.InitialDelay = 10;
            this.ToolTips.ReshowDelay = 2;
            this.ToolTips.ShowAlways = true;
            //
            //txtPassword
            //
            this.txtPassword.BackColor = System.Drawing.Color.FromArgb(255, 255, 192);
            this.txtPassword.Location = new System.Drawing.Point(71, 81);
            this.txtPassword.MaxLength = 30;
            this.txtPassword.Name = "txtPassword";
            this.txtPassword.PasswordChar = '*';
            this.txtPassword.Size = new System.Drawing.Size(212, 20);
            this.txtPassword.TabIndex = 37;
            this.ToolTips.SetToolTip(this.txtPassword, "Password is case sensitive.\r\nClick OK to con" +
            "tinue.");
            //
            //lblUsername
            //
            this.lblUsername.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.lblUsername.Location = new System.Drawing.Point(12, 57);
            this.lblUsername.Name = "lblUsername";
            this.lblUsername.Size = new System.Drawing.Size(66, 15);
            this.lblUsername.TabIndex = 41;
            this.lblUsername.Text = "User ID";
            this.lblUsername.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //Label2
            //
            this.Label2.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.Label2.Location = new System.Drawing.Point(12, 107);
            this.Label2.Name = "Label2";
            this.Label2.Size = new System.Drawing.Size(53, 15);
            this.Label2.TabIndex = 44;
            this.Label2.Text = "Domain";
            this.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleLeft;
            //
            //btnCancel
            //
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnCancel.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnCancel.Location = new System.Drawing.Point(294, 99);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(90, 30);
            this.btnCancel.TabIndex = 40;
            this.btnCancel.Text = "&Cancel";
            //
            //btnOK
            //
            this.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK;
            this.btnOK.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft;
            this.btnOK.ImeMode = System.Windows.Forms.ImeMode.NoControl;
            this.btnOK.Location = new System.Drawing.Point(294, 49);
            this.btnOK.Name = "btnOK";
            this.btnOK.Size = new System.Drawing.Size(90, 30);
            this.btnOK.TabIndex = 39;
            this.btnOK.Text = "&OK";
            //
            //LoginAS
            //
            this.AutoScaleDimensions = new System.Drawing.SizeF(6f, 13f);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(416, 154);
            this.Controls.Add(this.txtDomain);
            this.Controls.Add(this.Label1);
            this.Controls.Add(this.lblPassword);
            this.Controls.Add(this.txtUserID);
            this.Controls.Add(this.lblUsername);
            this.Controls.Add(this.Label2);
            this.Controls.Add(this.btnCancel);
            this.Controls.Add(this.btnOK);
            this.Controls.Add(this.txtPassword);
            this.Name = "LoginAS";
            this.Text = "Login AS";
            this.ResumeLayout(false);
            this.PerformLayout();
        }
        #endregion
    }
}
