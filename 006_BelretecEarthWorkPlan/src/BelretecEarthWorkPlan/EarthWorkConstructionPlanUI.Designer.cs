namespace BelretecEarthWorkPlan
{
    partial class EarthWorkConstructionPlanUI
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
            this.SurfacesGroupBox = new System.Windows.Forms.GroupBox();
            this.ExistingSurfaceLabel = new System.Windows.Forms.Label();
            this.ExistingSurfaceComboBox = new System.Windows.Forms.ComboBox();
            this.FinishedSurfaceLabel = new System.Windows.Forms.Label();
            this.FinishedSurfaceComboBox = new System.Windows.Forms.ComboBox();
            this.GridGroupBox = new System.Windows.Forms.GroupBox();
            this.GridPointLabel = new System.Windows.Forms.Label();
            this.GridPointXTextBox = new System.Windows.Forms.TextBox();
            this.GridPointYTextBox = new System.Windows.Forms.TextBox();
            this.PickPointButton = new System.Windows.Forms.Button();
            this.HorizontalIntervalLabel = new System.Windows.Forms.Label();
            this.HorizontalIntervalTextBox = new System.Windows.Forms.TextBox();
            this.VerticalIntervalLabel = new System.Windows.Forms.Label();
            this.VerticalIntervalTextBox = new System.Windows.Forms.TextBox();
            this.RotationAngleLabel = new System.Windows.Forms.Label();
            this.RotationAngleTextBox = new System.Windows.Forms.TextBox();
            this.GridLinesAngleLabel = new System.Windows.Forms.Label();
            this.GridLinesAngleTextBox = new System.Windows.Forms.TextBox();
            this.OptionsGroupBox = new System.Windows.Forms.GroupBox();
            this.BoundaryLabel = new System.Windows.Forms.Label();
            this.SelectBoundaryButton = new System.Windows.Forms.Button();
            this.StatisticalTableCheckBox = new System.Windows.Forms.CheckBox();
            this.DistanceLabelCheckBox = new System.Windows.Forms.CheckBox();
            this.MethodLabel = new System.Windows.Forms.Label();
            this.MethodComboBox = new System.Windows.Forms.ComboBox();
            this.CreatingPlanGroupBox = new System.Windows.Forms.GroupBox();
            this.CreatingPlanProgressBar = new System.Windows.Forms.ProgressBar();
            this.CreateButton = new System.Windows.Forms.Button();
            this.CloseButton = new System.Windows.Forms.Button();
            this.SurfacesGroupBox.SuspendLayout();
            this.GridGroupBox.SuspendLayout();
            this.OptionsGroupBox.SuspendLayout();
            this.CreatingPlanGroupBox.SuspendLayout();
            this.SuspendLayout();
            // 
            // SurfacesGroupBox
            // 
            this.SurfacesGroupBox.Controls.Add(this.ExistingSurfaceLabel);
            this.SurfacesGroupBox.Controls.Add(this.ExistingSurfaceComboBox);
            this.SurfacesGroupBox.Controls.Add(this.FinishedSurfaceLabel);
            this.SurfacesGroupBox.Controls.Add(this.FinishedSurfaceComboBox);
            this.SurfacesGroupBox.Location = new System.Drawing.Point(12, 12);
            this.SurfacesGroupBox.Name = "SurfacesGroupBox";
            this.SurfacesGroupBox.Size = new System.Drawing.Size(396, 80);
            this.SurfacesGroupBox.TabIndex = 0;
            this.SurfacesGroupBox.Text = "Surfaces";
            // 
            // ExistingSurfaceLabel
            // 
            this.ExistingSurfaceLabel.Location = new System.Drawing.Point(10, 22);
            this.ExistingSurfaceLabel.Name = "ExistingSurfaceLabel";
            this.ExistingSurfaceLabel.Size = new System.Drawing.Size(150, 20);
            this.ExistingSurfaceLabel.TabIndex = 1;
            this.ExistingSurfaceLabel.Text = "Existing ground surface:";
            // 
            // ExistingSurfaceComboBox
            // 
            this.ExistingSurfaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.ExistingSurfaceComboBox.Location = new System.Drawing.Point(170, 19);
            this.ExistingSurfaceComboBox.Name = "ExistingSurfaceComboBox";
            this.ExistingSurfaceComboBox.Size = new System.Drawing.Size(216, 21);
            this.ExistingSurfaceComboBox.TabIndex = 2;
            // 
            // FinishedSurfaceLabel
            // 
            this.FinishedSurfaceLabel.Location = new System.Drawing.Point(10, 50);
            this.FinishedSurfaceLabel.Name = "FinishedSurfaceLabel";
            this.FinishedSurfaceLabel.Size = new System.Drawing.Size(150, 20);
            this.FinishedSurfaceLabel.TabIndex = 3;
            this.FinishedSurfaceLabel.Text = "Finished design surface:";
            // 
            // FinishedSurfaceComboBox
            // 
            this.FinishedSurfaceComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.FinishedSurfaceComboBox.Location = new System.Drawing.Point(170, 47);
            this.FinishedSurfaceComboBox.Name = "FinishedSurfaceComboBox";
            this.FinishedSurfaceComboBox.Size = new System.Drawing.Size(216, 21);
            this.FinishedSurfaceComboBox.TabIndex = 4;
            // 
            // GridGroupBox
            // 
            this.GridGroupBox.Controls.Add(this.GridPointLabel);
            this.GridGroupBox.Controls.Add(this.GridPointXTextBox);
            this.GridGroupBox.Controls.Add(this.GridPointYTextBox);
            this.GridGroupBox.Controls.Add(this.PickPointButton);
            this.GridGroupBox.Controls.Add(this.HorizontalIntervalLabel);
            this.GridGroupBox.Controls.Add(this.HorizontalIntervalTextBox);
            this.GridGroupBox.Controls.Add(this.VerticalIntervalLabel);
            this.GridGroupBox.Controls.Add(this.VerticalIntervalTextBox);
            this.GridGroupBox.Controls.Add(this.RotationAngleLabel);
            this.GridGroupBox.Controls.Add(this.RotationAngleTextBox);
            this.GridGroupBox.Controls.Add(this.GridLinesAngleLabel);
            this.GridGroupBox.Controls.Add(this.GridLinesAngleTextBox);
            this.GridGroupBox.Location = new System.Drawing.Point(12, 98);
            this.GridGroupBox.Name = "GridGroupBox";
            this.GridGroupBox.Size = new System.Drawing.Size(396, 164);
            this.GridGroupBox.TabIndex = 5;
            this.GridGroupBox.Text = "Grid";
            // 
            // GridPointLabel
            // 
            this.GridPointLabel.Location = new System.Drawing.Point(10, 22);
            this.GridPointLabel.Name = "GridPointLabel";
            this.GridPointLabel.Size = new System.Drawing.Size(150, 20);
            this.GridPointLabel.TabIndex = 6;
            this.GridPointLabel.Text = "Grid origin X, Y:";
            // 
            // GridPointXTextBox
            // 
            this.GridPointXTextBox.Location = new System.Drawing.Point(170, 19);
            this.GridPointXTextBox.Name = "GridPointXTextBox";
            this.GridPointXTextBox.Size = new System.Drawing.Size(80, 20);
            this.GridPointXTextBox.TabIndex = 7;
            this.GridPointXTextBox.Text = "0";
            this.GridPointXTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // GridPointYTextBox
            // 
            this.GridPointYTextBox.Location = new System.Drawing.Point(256, 19);
            this.GridPointYTextBox.Name = "GridPointYTextBox";
            this.GridPointYTextBox.Size = new System.Drawing.Size(80, 20);
            this.GridPointYTextBox.TabIndex = 8;
            this.GridPointYTextBox.Text = "0";
            this.GridPointYTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // PickPointButton
            // 
            this.PickPointButton.Location = new System.Drawing.Point(342, 17);
            this.PickPointButton.Name = "PickPointButton";
            this.PickPointButton.Size = new System.Drawing.Size(44, 23);
            this.PickPointButton.TabIndex = 9;
            this.PickPointButton.Text = "Pick";
            this.PickPointButton.UseVisualStyleBackColor = true;
            this.PickPointButton.Click += new System.EventHandler(this.PickPointButton_Click);
            // 
            // HorizontalIntervalLabel
            // 
            this.HorizontalIntervalLabel.Location = new System.Drawing.Point(10, 50);
            this.HorizontalIntervalLabel.Name = "HorizontalIntervalLabel";
            this.HorizontalIntervalLabel.Size = new System.Drawing.Size(150, 20);
            this.HorizontalIntervalLabel.TabIndex = 10;
            this.HorizontalIntervalLabel.Text = "Horizontal interval:";
            // 
            // HorizontalIntervalTextBox
            // 
            this.HorizontalIntervalTextBox.Location = new System.Drawing.Point(170, 47);
            this.HorizontalIntervalTextBox.Name = "HorizontalIntervalTextBox";
            this.HorizontalIntervalTextBox.Size = new System.Drawing.Size(80, 20);
            this.HorizontalIntervalTextBox.TabIndex = 11;
            this.HorizontalIntervalTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // VerticalIntervalLabel
            // 
            this.VerticalIntervalLabel.Location = new System.Drawing.Point(10, 78);
            this.VerticalIntervalLabel.Name = "VerticalIntervalLabel";
            this.VerticalIntervalLabel.Size = new System.Drawing.Size(150, 20);
            this.VerticalIntervalLabel.TabIndex = 12;
            this.VerticalIntervalLabel.Text = "Vertical interval:";
            // 
            // VerticalIntervalTextBox
            // 
            this.VerticalIntervalTextBox.Location = new System.Drawing.Point(170, 75);
            this.VerticalIntervalTextBox.Name = "VerticalIntervalTextBox";
            this.VerticalIntervalTextBox.Size = new System.Drawing.Size(80, 20);
            this.VerticalIntervalTextBox.TabIndex = 13;
            this.VerticalIntervalTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // RotationAngleLabel
            // 
            this.RotationAngleLabel.Location = new System.Drawing.Point(10, 106);
            this.RotationAngleLabel.Name = "RotationAngleLabel";
            this.RotationAngleLabel.Size = new System.Drawing.Size(150, 20);
            this.RotationAngleLabel.TabIndex = 14;
            this.RotationAngleLabel.Text = "Grid rotation angle:";
            // 
            // RotationAngleTextBox
            // 
            this.RotationAngleTextBox.Location = new System.Drawing.Point(170, 103);
            this.RotationAngleTextBox.Name = "RotationAngleTextBox";
            this.RotationAngleTextBox.Size = new System.Drawing.Size(80, 20);
            this.RotationAngleTextBox.TabIndex = 15;
            this.RotationAngleTextBox.Text = "0";
            this.RotationAngleTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // GridLinesAngleLabel
            // 
            this.GridLinesAngleLabel.Location = new System.Drawing.Point(10, 134);
            this.GridLinesAngleLabel.Name = "GridLinesAngleLabel";
            this.GridLinesAngleLabel.Size = new System.Drawing.Size(150, 20);
            this.GridLinesAngleLabel.TabIndex = 16;
            this.GridLinesAngleLabel.Text = "Angle between grid lines:";
            // 
            // GridLinesAngleTextBox
            // 
            this.GridLinesAngleTextBox.Location = new System.Drawing.Point(170, 131);
            this.GridLinesAngleTextBox.Name = "GridLinesAngleTextBox";
            this.GridLinesAngleTextBox.Size = new System.Drawing.Size(80, 20);
            this.GridLinesAngleTextBox.TabIndex = 17;
            this.GridLinesAngleTextBox.Text = "90";
            this.GridLinesAngleTextBox.TextChanged += new System.EventHandler(this.Input_Changed);
            // 
            // OptionsGroupBox
            // 
            this.OptionsGroupBox.Controls.Add(this.BoundaryLabel);
            this.OptionsGroupBox.Controls.Add(this.SelectBoundaryButton);
            this.OptionsGroupBox.Controls.Add(this.StatisticalTableCheckBox);
            this.OptionsGroupBox.Controls.Add(this.DistanceLabelCheckBox);
            this.OptionsGroupBox.Controls.Add(this.MethodLabel);
            this.OptionsGroupBox.Controls.Add(this.MethodComboBox);
            this.OptionsGroupBox.Location = new System.Drawing.Point(12, 268);
            this.OptionsGroupBox.Name = "OptionsGroupBox";
            this.OptionsGroupBox.Size = new System.Drawing.Size(396, 124);
            this.OptionsGroupBox.TabIndex = 18;
            this.OptionsGroupBox.Text = "Options";
            // 
            // BoundaryLabel
            // 
            this.BoundaryLabel.Location = new System.Drawing.Point(10, 22);
            this.BoundaryLabel.Name = "BoundaryLabel";
            this.BoundaryLabel.Size = new System.Drawing.Size(230, 20);
            this.BoundaryLabel.TabIndex = 19;
            this.BoundaryLabel.Text = "Boundary polyline (optional):";
            // 
            // SelectBoundaryButton
            // 
            this.SelectBoundaryButton.Location = new System.Drawing.Point(250, 17);
            this.SelectBoundaryButton.Name = "SelectBoundaryButton";
            this.SelectBoundaryButton.Size = new System.Drawing.Size(136, 23);
            this.SelectBoundaryButton.TabIndex = 20;
            this.SelectBoundaryButton.Text = "Select boundary";
            this.SelectBoundaryButton.UseVisualStyleBackColor = true;
            this.SelectBoundaryButton.Click += new System.EventHandler(this.SelectBoundaryButton_Click);
            // 
            // StatisticalTableCheckBox
            // 
            this.StatisticalTableCheckBox.Location = new System.Drawing.Point(10, 46);
            this.StatisticalTableCheckBox.Name = "StatisticalTableCheckBox";
            this.StatisticalTableCheckBox.Size = new System.Drawing.Size(376, 20);
            this.StatisticalTableCheckBox.TabIndex = 21;
            this.StatisticalTableCheckBox.Text = "Totals per grid row and column";
            this.StatisticalTableCheckBox.UseVisualStyleBackColor = true;
            this.StatisticalTableCheckBox.CheckedChanged += new System.EventHandler(this.Input_Changed);
            // 
            // DistanceLabelCheckBox
            // 
            this.DistanceLabelCheckBox.Location = new System.Drawing.Point(10, 68);
            this.DistanceLabelCheckBox.Name = "DistanceLabelCheckBox";
            this.DistanceLabelCheckBox.Size = new System.Drawing.Size(376, 20);
            this.DistanceLabelCheckBox.TabIndex = 22;
            this.DistanceLabelCheckBox.Text = "Grid spacing along the edges";
            this.DistanceLabelCheckBox.UseVisualStyleBackColor = true;
            this.DistanceLabelCheckBox.CheckedChanged += new System.EventHandler(this.Input_Changed);
            // 
            // MethodLabel
            // 
            this.MethodLabel.Location = new System.Drawing.Point(10, 94);
            this.MethodLabel.Name = "MethodLabel";
            this.MethodLabel.Size = new System.Drawing.Size(150, 20);
            this.MethodLabel.TabIndex = 23;
            this.MethodLabel.Text = "Calculation method:";
            // 
            // MethodComboBox
            // 
            this.MethodComboBox.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList;
            this.MethodComboBox.Location = new System.Drawing.Point(170, 91);
            this.MethodComboBox.Name = "MethodComboBox";
            this.MethodComboBox.Size = new System.Drawing.Size(216, 21);
            this.MethodComboBox.TabIndex = 24;
            this.MethodComboBox.SelectedIndexChanged += new System.EventHandler(this.Input_Changed);
            // 
            // CreatingPlanGroupBox
            // 
            this.CreatingPlanGroupBox.Controls.Add(this.CreatingPlanProgressBar);
            this.CreatingPlanGroupBox.Location = new System.Drawing.Point(12, 398);
            this.CreatingPlanGroupBox.Name = "CreatingPlanGroupBox";
            this.CreatingPlanGroupBox.Size = new System.Drawing.Size(396, 50);
            this.CreatingPlanGroupBox.TabIndex = 25;
            this.CreatingPlanGroupBox.Text = "Creating the plan";
            this.CreatingPlanGroupBox.Visible = false;
            // 
            // CreatingPlanProgressBar
            // 
            this.CreatingPlanProgressBar.Location = new System.Drawing.Point(10, 20);
            this.CreatingPlanProgressBar.Name = "CreatingPlanProgressBar";
            this.CreatingPlanProgressBar.Size = new System.Drawing.Size(376, 20);
            this.CreatingPlanProgressBar.TabIndex = 26;
            this.CreatingPlanProgressBar.Visible = false;
            // 
            // CreateButton
            // 
            this.CreateButton.Location = new System.Drawing.Point(252, 456);
            this.CreateButton.Name = "CreateButton";
            this.CreateButton.Size = new System.Drawing.Size(75, 23);
            this.CreateButton.TabIndex = 27;
            this.CreateButton.Text = "Create";
            this.CreateButton.UseVisualStyleBackColor = true;
            this.CreateButton.Click += new System.EventHandler(this.CreateButton_Click);
            // 
            // CloseButton
            // 
            this.CloseButton.DialogResult = System.Windows.Forms.DialogResult.Cancel;
            this.CloseButton.Location = new System.Drawing.Point(333, 456);
            this.CloseButton.Name = "CloseButton";
            this.CloseButton.Size = new System.Drawing.Size(75, 23);
            this.CloseButton.TabIndex = 28;
            this.CloseButton.Text = "Cancel";
            // 
            // EarthWorkConstructionPlanUI
            // 
            this.AcceptButton = this.CreateButton;
            this.AutoScaleDimensions = new System.Drawing.SizeF(6F, 13F);
            this.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font;
            this.CancelButton = this.CloseButton;
            this.ClientSize = new System.Drawing.Size(420, 491);
            this.Controls.Add(this.SurfacesGroupBox);
            this.Controls.Add(this.GridGroupBox);
            this.Controls.Add(this.OptionsGroupBox);
            this.Controls.Add(this.CreatingPlanGroupBox);
            this.Controls.Add(this.CreateButton);
            this.Controls.Add(this.CloseButton);
            this.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog;
            this.MaximizeBox = false;
            this.MinimizeBox = false;
            this.Name = "EarthWorkConstructionPlanUI";
            this.ShowInTaskbar = false;
            this.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen;
            this.Text = "Earthwork Construction Plan";
            this.SurfacesGroupBox.ResumeLayout(false);
            this.SurfacesGroupBox.PerformLayout();
            this.GridGroupBox.ResumeLayout(false);
            this.GridGroupBox.PerformLayout();
            this.OptionsGroupBox.ResumeLayout(false);
            this.OptionsGroupBox.PerformLayout();
            this.CreatingPlanGroupBox.ResumeLayout(false);
            this.CreatingPlanGroupBox.PerformLayout();
            this.ResumeLayout(false);

        }

        #endregion

        private System.Windows.Forms.GroupBox SurfacesGroupBox;
        private System.Windows.Forms.Label ExistingSurfaceLabel;
        private System.Windows.Forms.Label FinishedSurfaceLabel;
        private System.Windows.Forms.GroupBox GridGroupBox;
        private System.Windows.Forms.Label GridPointLabel;
        private System.Windows.Forms.Button PickPointButton;
        private System.Windows.Forms.Label HorizontalIntervalLabel;
        private System.Windows.Forms.TextBox HorizontalIntervalTextBox;
        private System.Windows.Forms.Label VerticalIntervalLabel;
        private System.Windows.Forms.TextBox VerticalIntervalTextBox;
        private System.Windows.Forms.Label RotationAngleLabel;
        private System.Windows.Forms.TextBox RotationAngleTextBox;
        private System.Windows.Forms.Label GridLinesAngleLabel;
        private System.Windows.Forms.TextBox GridLinesAngleTextBox;
        private System.Windows.Forms.GroupBox OptionsGroupBox;
        private System.Windows.Forms.Label BoundaryLabel;
        private System.Windows.Forms.Button SelectBoundaryButton;
        private System.Windows.Forms.CheckBox StatisticalTableCheckBox;
        private System.Windows.Forms.CheckBox DistanceLabelCheckBox;
        private System.Windows.Forms.Label MethodLabel;
        private System.Windows.Forms.ComboBox MethodComboBox;
        private System.Windows.Forms.Button CreateButton;
        private System.Windows.Forms.Button CloseButton;
    }
}
