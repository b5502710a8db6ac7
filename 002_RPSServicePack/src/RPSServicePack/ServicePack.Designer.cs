namespace RPSServicePack
{
    partial class ServicePack
    {
        /// <summary>
        /// Required designer variable.
        /// </summary>
        private System.ComponentModel.IContainer components = null;

        /// <summary>
        /// Clean up any resources being used.
        /// </summary>
        /// <param name="disposing">true if managed resources should be disposed; otherwise, false.</param>
        protected override void Dispose(bool disposing)
        {
            if (disposing && (components != null))
            {
                components.Dispose();
            }
            base.Dispose(disposing);
        }

        #region Windows Form Designer generated code

        /// <summary>
        /// Required method for Designer support - do not modify
        /// the contents of this method with the code editor.
        /// </summary>
        private void InitializeComponent()
        {
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(ServicePack));
            this.lblrpsversionheading = new System.Windows.Forms.Label();
            this.lblRPSVER = new System.Windows.Forms.Label();
            this.btnservicepack = new System.Windows.Forms.Button();
            this.label2 = new System.Windows.Forms.Label();
            this.btnrevertservicepack = new System.Windows.Forms.Button();
            this.label3 = new System.Windows.Forms.Label();
            this.label4 = new System.Windows.Forms.Label();
            this.btncancel = new System.Windows.Forms.Button();
            this.label1 = new System.Windows.Forms.Label();
            this.SuspendLayout();
            // 
            // lblrpsversionheading
            // 
            this.lblrpsversionheading.Font = new System.Drawing.Font("Microsoft Sans Serif", 8.25F, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, ((byte)(0)));
            this.lblrpsversionheading.Location = new System.Drawing.Point(12, 101);
            this.lblrpsversionheading.Name = "lblrpsversionheading";
            this.lblrpsversionheading.Size = new System.Drawing.Size(178, 26);
            this.lblrpsversionheading.TabIndex = 0;
            this.lblrpsversionheading.Text = "Current RPS version installed:";
           
            // 
            // lblRPSVER
            // 
            this.lblRPSVER.AutoSize = true;
            this.lblRPSVER.Location = new System.Drawing.Point(185, 101);
            this.lblRPSVER.Name = "lblRPSVER";
            this.lblRPSVER.Size = new System.Drawing.Size(87, 13);
            this.lblRPSVER.TabIndex = 1;
            this.lblRPSVER.Text = "No RPS installed";
            // 
            // btnservicepack
            // 
            this.btnservicepack.Location = new System.Drawing.Point(9, 130);
            this.btnservicepack.Name = "btnservicepack";
            this.btnservicepack.Size = new System.Drawing.Size(134, 26);
            this.btnservicepack.TabIndex = 2;
            this.btnservicepack.Text = "Install RPS 6.10SP1";
            this.btnservicepack.UseVisualStyleBackColor = true;
            this.btnservicepack.Click += new System.EventHandler(this.btnservicepack_Click);
            //
            // label2
            // 
            this.label2.BackColor = System.Drawing.SystemColors.Control;
            this.label2.Location = new System.Drawing.Point(12, 25);
            this.label2.Name = "label2";
            this.label2.Size = new System.Drawing.Size(343, 19);
            this.label2.TabIndex = 5;
            this.label2.Text = "This Services Pack applies only to RPS 6.10.001 and addresses:";
            // 
            // btnrevertservicepack
            // 
            this.btnrevertservicepack.Location = new System.Drawing.Point(10, 130);
            this.btnrevertservicepack.Name = "btnrevertservicepack";
            this.btnrevertservicepack.Size = new System.Drawing.Size(133, 26);
            this.btnrevertservicepack.TabIndex = 11;
            this.btnrevertservicepack.Text = "Uninstall RPS 6.10SP1";
            this.btnrevertservicepack.UseVisualStyleBackColor = true;
            this.btnrevertservicepack.Visible = false;
            this.btnrevertservicepack.Click += new System.EventHandler(this.btnrevertservicepack_Click);
            // 
            // label3
            // 
            this.label3.BackColor = System.Drawing.SystemColors.Control;
            this.label3.Location = new System.Drawing.Point(20, 47);
            this.label3.Name = "label3";
            this.label3.Size = new System.Drawing.Size(467, 21);
            this.label3.TabIndex = 12;
            this.label3.Text = "-\t “Cloud token is missing” error with ability to build Remote Access Profiles using Cloud.  \r\n";
            // 
            // label4
            // 
            this.label4.BackColor = System.Drawing.SystemColors.Control;
            this.label4.Location = new System.Drawing.Point(18, 68);
            this.label4.Name = "label4";
            this.label4.Size = new System.Drawing.Size(406, 21);
            this.label4.TabIndex = 13;
            this.label4.Text = "-\t  Saving Easy Series V3+ panel configurations with SQL2017  ";
            // 
            // btncancel
            // 
            this.btncancel.Location = new System.Drawing.Point(407, 130);
            this.btncancel.Name = "btncancel";
            this.btncancel.Size = new System.Drawing.Size(97, 26);
            this.btncancel.TabIndex = 14;
            this.btncancel.Text = "Cancel";
            this.btncancel.UseVisualStyleBackColor = true;
            this.btncancel.Click += new System.EventHandler(this.btncancel_Click);
            // 
            // label1
            // 
            this.label1.BackColor = System.Drawing.SystemColors.Control;
            this.label1.Location = new System.Drawing.Point(11, 4);
            this.label1.Name = "label1";
            this.label1.Size = new System.Drawing.Size(410, 19);
            this.label1.TabIndex = 15;
            this.label1.Text = "RPS 6.10 Service Pack 1 is already installed. Do you want to uninstall or Cancel?" +
    "";
            this.label1.Visible = false;
            // 
            // ServicePack
            // 
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.ClientSize = new System.Drawing.Size(516, 166);
            this.Controls.Add(this.label1);
            this.Controls.Add(this.btncancel);
            this.Controls.Add(this.label4);
            this.Controls.Add(this.label3);
            this.Controls.Add(this.btnrevertservicepack);
            this.Controls.Add(this.label2);
            this.Controls.Add(this.btnservicepack);
            this.Controls.Add(this.lblRPSVER);
            this.Controls.Add(this.lblrpsversionheading);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "ServicePack";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "RPS 6.10 Service Pack 1";
            this.Load += new System.EventHandler(this.ServicePack_Load);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblrpsversionheading;
        private System.Windows.Forms.Label lblRPSVER;
        private System.Windows.Forms.Button btnservicepack;
        private System.Windows.Forms.Label label2;
        private System.Windows.Forms.Button btnrevertservicepack;
        private System.Windows.Forms.Label label3;
        private System.Windows.Forms.Label label4;
        private System.Windows.Forms.Button btncancel;
        private System.Windows.Forms.Label label1;
    }
}
