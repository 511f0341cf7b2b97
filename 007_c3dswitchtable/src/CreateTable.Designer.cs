namespace c3d_switchtable
{
    partial class CreateTable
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
            this.components = new System.ComponentModel.Container();
            System.ComponentModel.ComponentResourceManager resources = new System.ComponentModel.ComponentResourceManager(typeof(CreateTable));
            this.lblPreset = new System.Windows.Forms.Label();
            this.comboBoxPreset = new System.Windows.Forms.ComboBox();
            this.btnEdit = new System.Windows.Forms.Button();
            this.lblAlignment = new System.Windows.Forms.Label();
            this.comboBoxAlignment = new System.Windows.Forms.ComboBox();
            this.lblColor = new System.Windows.Forms.Label();
            this.comboBoxColor = new System.Windows.Forms.ComboBox();
            this.btnColor = new System.Windows.Forms.Button();
            this.lblRowHeight = new System.Windows.Forms.Label();
            this.textBoxRowHeight = new System.Windows.Forms.TextBox();
            this.lblTextHeight = new System.Windows.Forms.Label();
            this.textBoxTextHeight = new System.Windows.Forms.TextBox();
            this.radioAll = new System.Windows.Forms.RadioButton();
            this.radioAlignment = new System.Windows.Forms.RadioButton();
            this.radioSelected = new System.Windows.Forms.RadioButton();
            this.lblPicked = new System.Windows.Forms.Label();
            this.btnPick = new System.Windows.Forms.Button();
            this.groupBoxType = new System.Windows.Forms.GroupBox();
            this.btnDraw = new System.Windows.Forms.Button();
            this.btnCancel = new System.Windows.Forms.Button();
            this.toolTip1 = new System.Windows.Forms.ToolTip(this.components);
            this.groupBoxType.SuspendLayout();
            this.SuspendLayout();
            // 
            // lblPreset
            // 
            this.lblPreset.Location = new System.Drawing.Point(12, 15);
            this.lblPreset.Name = "lblPreset";
            this.lblPreset.Size = new System.Drawing.Size(110, 20);
            this.lblPreset.Text = "Table preset";
            // 
            // comboBoxPreset
            // 
            this.comboBoxPreset.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxPreset.FormattingEnabled = true;
            this.comboBoxPreset.Location = new System.Drawing.Point(128, 12);
            this.comboBoxPreset.Name = "comboBoxPreset";
            this.comboBoxPreset.Size = new System.Drawing.Size(180, 21);
            this.comboBoxPreset.TabIndex = 0;
            // 
            // btnEdit
            // 
            this.btnEdit.Image = global::c3d_switchtable.Properties.Resources.ALTAVAN_settings;
            this.btnEdit.Location = new System.Drawing.Point(314, 7);
            this.btnEdit.Name = "btnEdit";
            this.btnEdit.Size = new System.Drawing.Size(30, 30);
            this.btnEdit.TabIndex = 1;
            this.btnEdit.UseVisualStyleBackColor = true;
            this.btnEdit.Click += new System.EventHandler(this.btnEdit_Click);
            // 
            // lblAlignment
            // 
            this.lblAlignment.Location = new System.Drawing.Point(12, 47);
            this.lblAlignment.Name = "lblAlignment";
            this.lblAlignment.Size = new System.Drawing.Size(110, 20);
            this.lblAlignment.Text = "Alignment";
            // 
            // comboBoxAlignment
            // 
            this.comboBoxAlignment.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxAlignment.FormattingEnabled = true;
            this.comboBoxAlignment.Location = new System.Drawing.Point(128, 44);
            this.comboBoxAlignment.Name = "comboBoxAlignment";
            this.comboBoxAlignment.Size = new System.Drawing.Size(180, 21);
            this.comboBoxAlignment.TabIndex = 2;
            // 
            // lblColor
            // 
            this.lblColor.Location = new System.Drawing.Point(12, 79);
            this.lblColor.Name = "lblColor";
            this.lblColor.Size = new System.Drawing.Size(110, 20);
            this.lblColor.Text = "Colour";
            // 
            // comboBoxColor
            // 
            this.comboBoxColor.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.comboBoxColor.FormattingEnabled = true;
            this.comboBoxColor.Location = new System.Drawing.Point(128, 76);
            this.comboBoxColor.Name = "comboBoxColor";
            this.comboBoxColor.Size = new System.Drawing.Size(180, 21);
            this.comboBoxColor.TabIndex = 3;
            this.comboBoxColor.SelectedIndexChanged += new System.EventHandler(this.comboBoxColor_SelectedIndexChanged);
            // 
            // btnColor
            // 
            this.btnColor.Image = global::c3d_switchtable.Properties.Resources.general_settings_collection;
            this.btnColor.Location = new System.Drawing.Point(314, 71);
            this.btnColor.Name = "btnColor";
            this.btnColor.Size = new System.Drawing.Size(30, 30);
            this.btnColor.TabIndex = 4;
            this.btnColor.UseVisualStyleBackColor = true;
            this.btnColor.Click += new System.EventHandler(this.btnColor_Click);
            // 
            // lblRowHeight
            // 
            this.lblRowHeight.Location = new System.Drawing.Point(12, 111);
            this.lblRowHeight.Name = "lblRowHeight";
            this.lblRowHeight.Size = new System.Drawing.Size(110, 20);
            this.lblRowHeight.Text = "Row height";
            // 
            // textBoxRowHeight
            // 
            this.textBoxRowHeight.Location = new System.Drawing.Point(128, 108);
            this.textBoxRowHeight.Name = "textBoxRowHeight";
            this.textBoxRowHeight.Size = new System.Drawing.Size(80, 20);
            this.textBoxRowHeight.TabIndex = 5;
            this.textBoxRowHeight.Text = "5";
            // 
            // lblTextHeight
            // 
            this.lblTextHeight.Location = new System.Drawing.Point(12, 139);
            this.lblTextHeight.Name = "lblTextHeight";
            this.lblTextHeight.Size = new System.Drawing.Size(110, 20);
            this.lblTextHeight.Text = "Text height";
            // 
            // textBoxTextHeight
            // 
            this.textBoxTextHeight.Location = new System.Drawing.Point(128, 136);
            this.textBoxTextHeight.Name = "textBoxTextHeight";
            this.textBoxTextHeight.Size = new System.Drawing.Size(80, 20);
            this.textBoxTextHeight.TabIndex = 6;
            this.textBoxTextHeight.Text = "2.5";
            // 
            // radioAll
            // 
            this.radioAll.Checked = true;
            this.radioAll.Location = new System.Drawing.Point(12, 20);
            this.radioAll.Name = "radioAll";
            this.radioAll.Size = new System.Drawing.Size(260, 20);
            this.radioAll.TabIndex = 0;
            this.radioAll.TabStop = true;
            this.radioAll.Text = "All turnouts";
            this.radioAll.UseVisualStyleBackColor = true;
            // 
            // radioAlignment
            // 
            this.radioAlignment.Location = new System.Drawing.Point(12, 44);
            this.radioAlignment.Name = "radioAlignment";
            this.radioAlignment.Size = new System.Drawing.Size(260, 20);
            this.radioAlignment.TabIndex = 1;
            this.radioAlignment.Text = "Turnouts of the alignment";
            this.radioAlignment.UseVisualStyleBackColor = true;
            // 
            // radioSelected
            // 
            this.radioSelected.Location = new System.Drawing.Point(12, 68);
            this.radioSelected.Name = "radioSelected";
            this.radioSelected.Size = new System.Drawing.Size(220, 20);
            this.radioSelected.TabIndex = 2;
            this.radioSelected.Text = "Selected turnouts";
            this.radioSelected.UseVisualStyleBackColor = true;
            // 
            // lblPicked
            // 
            this.lblPicked.Location = new System.Drawing.Point(236, 70);
            this.lblPicked.Name = "lblPicked";
            this.lblPicked.Size = new System.Drawing.Size(40, 20);
            this.lblPicked.Text = "0";
            // 
            // btnPick
            // 
            this.btnPick.Image = global::c3d_switchtable.Properties.Resources.ALTAVAN_Pick18;
            this.btnPick.Location = new System.Drawing.Point(290, 62);
            this.btnPick.Name = "btnPick";
            this.btnPick.Size = new System.Drawing.Size(30, 30);
            this.btnPick.TabIndex = 3;
            this.btnPick.UseVisualStyleBackColor = true;
            this.btnPick.Click += new System.EventHandler(this.btnPick_Click);
            // 
            // groupBoxType
            // 
            this.groupBoxType.Controls.Add(this.radioAll);
            this.groupBoxType.Controls.Add(this.radioAlignment);
            this.groupBoxType.Controls.Add(this.radioSelected);
            this.groupBoxType.Controls.Add(this.lblPicked);
            this.groupBoxType.Controls.Add(this.btnPick);
            this.groupBoxType.Location = new System.Drawing.Point(12, 168);
            this.groupBoxType.Name = "groupBoxType";
            this.groupBoxType.Size = new System.Drawing.Size(332, 100);
            this.groupBoxType.TabIndex = 7;
            this.groupBoxType.TabStop = false;
            this.groupBoxType.Text = "Table type";
            // 
            // btnDraw
            // 
            this.btnDraw.Location = new System.Drawing.Point(178, 280);
            this.btnDraw.Name = "btnDraw";
            this.btnDraw.Size = new System.Drawing.Size(80, 24);
            this.btnDraw.TabIndex = 8;
            this.btnDraw.Text = "Draw";
            this.btnDraw.UseVisualStyleBackColor = true;
            this.btnDraw.Click += new System.EventHandler(this.btnDraw_Click);
            // 
            // btnCancel
            // 
            this.btnCancel.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.btnCancel.Location = new System.Drawing.Point(264, 280);
            this.btnCancel.Name = "btnCancel";
            this.btnCancel.Size = new System.Drawing.Size(80, 24);
            this.btnCancel.TabIndex = 9;
            this.btnCancel.Text = "Cancel";
            this.btnCancel.UseVisualStyleBackColor = true;
            // 
            // CreateTable
            // 
            this.AcceptButton = this.btnDraw;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.btnCancel;
            this.ClientSize = new System.Drawing.Size(356, 316);
            this.Controls.Add(this.lblPreset);
            this.Controls.Add(this.comboBoxPreset);
            this.Controls.Add(this.btnEdit);
            this.Controls.Add(this.lblAlignment);
            this.Controls.Add(this.comboBoxAlignment);
            this.Controls.Add(this.lblColor);
            this.Controls.Add(this.comboBoxColor);
            this.Controls.Add(this.btnColor);
            this.Controls.Add(this.lblRowHeight);
            this.Controls.Add(this.textBoxRowHeight);
            this.Controls.Add(this.lblTextHeight);
            this.Controls.Add(this.textBoxTextHeight);
            this.Controls.Add(this.groupBoxType);
            this.Controls.Add(this.btnDraw);
            this.Controls.Add(this.btnCancel);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.Icon = ((System.Drawing.Icon)(resources.GetObject("$this.Icon")));
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "CreateTable";
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "CreateTable";
            this.Load += new System.EventHandler(this.CreateTable_Load);
            this.groupBoxType.ResumeLayout(false);
            this.ResumeLayout(false);
            this.PerformLayout();

        }

        #endregion

        private System.Windows.Forms.Label lblPreset;
        private System.Windows.Forms.ComboBox comboBoxPreset;
        private System.Windows.Forms.Button btnEdit;
        private System.Windows.Forms.Label lblAlignment;
        private System.Windows.Forms.ComboBox comboBoxAlignment;
        private System.Windows.Forms.Label lblColor;
        private System.Windows.Forms.ComboBox comboBoxColor;
        private System.Windows.Forms.Button btnColor;
        private System.Windows.Forms.Label lblRowHeight;
        private System.Windows.Forms.TextBox textBoxRowHeight;
        private System.Windows.Forms.Label lblTextHeight;
        private System.Windows.Forms.TextBox textBoxTextHeight;
        private System.Windows.Forms.RadioButton radioAll;
        private System.Windows.Forms.RadioButton radioAlignment;
        private System.Windows.Forms.RadioButton radioSelected;
        private System.Windows.Forms.Label lblPicked;
        private System.Windows.Forms.Button btnPick;
        private System.Windows.Forms.GroupBox groupBoxType;
        private System.Windows.Forms.Button btnDraw;
        private System.Windows.Forms.Button btnCancel;
        private System.Windows.Forms.ToolTip toolTip1;
    }
}
