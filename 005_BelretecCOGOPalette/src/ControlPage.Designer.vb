Imports System.Windows.Forms

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class ControlPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ControlPage))
        Me.TraverseToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenButton = New System.Windows.Forms.ToolStripButton()
        Me.CreateFromPolyline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveAsButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.SettingsButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.CheckButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ClosedCheckBox = New System.Windows.Forms.CheckBox()
        Me.POCGroupBox = New System.Windows.Forms.GroupBox()
        Me.ClearPOC = New System.Windows.Forms.Button()
        Me.Label10 = New System.Windows.Forms.Label()
        Me.Label7 = New System.Windows.Forms.Label()
        Me.POCName = New System.Windows.Forms.TextBox()
        Me.POCText = New System.Windows.Forms.TextBox()
        Me.Label8 = New System.Windows.Forms.Label()
        Me.POCNorth = New System.Windows.Forms.TextBox()
        Me.PickPOCButton = New System.Windows.Forms.Button()
        Me.POCEast = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label9 = New System.Windows.Forms.Label()
        Me.POBName = New System.Windows.Forms.TextBox()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.PickPOBButton = New System.Windows.Forms.Button()
        Me.POBEast = New System.Windows.Forms.TextBox()
        Me.POBNorth = New System.Windows.Forms.TextBox()
        Me.POBText = New System.Windows.Forms.TextBox()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Label5 = New System.Windows.Forms.Label()
        Me.TextBox6 = New System.Windows.Forms.TextBox()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Label4 = New System.Windows.Forms.Label()
        Me.TextBox5 = New System.Windows.Forms.TextBox()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.TextBox4 = New System.Windows.Forms.TextBox()
        Me.CheckBox2 = New System.Windows.Forms.CheckBox()
        Me.ClosureLabel = New System.Windows.Forms.Label()
        Me.TraverseToolStrip.SuspendLayout()
        Me.POCGroupBox.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TraverseToolStrip
        '
        Me.TraverseToolStrip.BackColor = System.Drawing.SystemColors.ControlDarkDark
        Me.TraverseToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TraverseToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.CreateFromPolyline, Me.ToolStripSeparator6, Me.SaveButton, Me.SaveAsButton, Me.ToolStripSeparator3, Me.SettingsButton, Me.ToolStripSeparator1, Me.CheckButton, Me.ToolStripSeparator7})
        resources.ApplyResources(Me.TraverseToolStrip, "TraverseToolStrip")
        Me.TraverseToolStrip.Name = "TraverseToolStrip"
        Me.TraverseToolStrip.RenderMode = System.Windows.Forms.ToolStripRenderMode.System
        '
        'NewButton
        '
        Me.NewButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.NewButton, "NewButton")
        Me.NewButton.Name = "NewButton"
        '
        'OpenButton
        '
        Me.OpenButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.OpenButton, "OpenButton")
        Me.OpenButton.Name = "OpenButton"
        '
        'CreateFromPolyline
        '
        Me.CreateFromPolyline.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CreateFromPolyline, "CreateFromPolyline")
        Me.CreateFromPolyline.Name = "CreateFromPolyline"
        '
        'ToolStripSeparator6
        '
        Me.ToolStripSeparator6.Name = "ToolStripSeparator6"
        resources.ApplyResources(Me.ToolStripSeparator6, "ToolStripSeparator6")
        '
        'SaveButton
        '
        Me.SaveButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SaveButton, "SaveButton")
        Me.SaveButton.Name = "SaveButton"
        '
        'SaveAsButton
        '
        Me.SaveAsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SaveAsButton, "SaveAsButton")
        Me.SaveAsButton.Name = "SaveAsButton"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'SettingsButton
        '
        Me.SettingsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.SettingsButton, "SettingsButton")
        Me.SettingsButton.Name = "SettingsButton"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'CheckButton
        '
        Me.CheckButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.CheckButton, "CheckButton")
        Me.CheckButton.Name = "CheckButton"
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'ClosedCheckBox
        '
        resources.ApplyResources(Me.ClosedCheckBox, "ClosedCheckBox")
        Me.ClosedCheckBox.Name = "ClosedCheckBox"
        Me.ClosedCheckBox.UseVisualStyleBackColor = True
        '
        'POCGroupBox
        '
        Me.POCGroupBox.Controls.Add(Me.ClearPOC)
        Me.POCGroupBox.Controls.Add(Me.Label10)
        Me.POCGroupBox.Controls.Add(Me.Label7)
        Me.POCGroupBox.Controls.Add(Me.POCName)
        Me.POCGroupBox.Controls.Add(Me.POCText)
        Me.POCGroupBox.Controls.Add(Me.Label8)
        Me.POCGroupBox.Controls.Add(Me.POCNorth)
        Me.POCGroupBox.Controls.Add(Me.PickPOCButton)
        Me.POCGroupBox.Controls.Add(Me.POCEast)
        resources.ApplyResources(Me.POCGroupBox, "POCGroupBox")
        Me.POCGroupBox.Name = "POCGroupBox"
        Me.POCGroupBox.TabStop = False
        '
        'ClearPOC
        '
        resources.ApplyResources(Me.ClearPOC, "ClearPOC")
        Me.ClearPOC.Name = "ClearPOC"
        Me.ClearPOC.UseVisualStyleBackColor = True
        '
        'Label10
        '
        resources.ApplyResources(Me.Label10, "Label10")
        Me.Label10.Name = "Label10"
        '
        'Label7
        '
        resources.ApplyResources(Me.Label7, "Label7")
        Me.Label7.Name = "Label7"
        '
        'POCName
        '
        resources.ApplyResources(Me.POCName, "POCName")
        Me.POCName.Name = "POCName"
        '
        'POCText
        '
        resources.ApplyResources(Me.POCText, "POCText")
        Me.POCText.Name = "POCText"
        '
        'Label8
        '
        resources.ApplyResources(Me.Label8, "Label8")
        Me.Label8.Name = "Label8"
        '
        'POCNorth
        '
        resources.ApplyResources(Me.POCNorth, "POCNorth")
        Me.POCNorth.Name = "POCNorth"
        '
        'PickPOCButton
        '
        resources.ApplyResources(Me.PickPOCButton, "PickPOCButton")
        Me.PickPOCButton.Name = "PickPOCButton"
        Me.PickPOCButton.UseVisualStyleBackColor = True
        '
        'POCEast
        '
        resources.ApplyResources(Me.POCEast, "POCEast")
        Me.POCEast.Name = "POCEast"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label9)
        Me.GroupBox1.Controls.Add(Me.POBName)
        Me.GroupBox1.Controls.Add(Me.Label2)
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Controls.Add(Me.PickPOBButton)
        Me.GroupBox1.Controls.Add(Me.POBEast)
        Me.GroupBox1.Controls.Add(Me.POBNorth)
        Me.GroupBox1.Controls.Add(Me.ClosedCheckBox)
        Me.GroupBox1.Controls.Add(Me.POBText)
        resources.ApplyResources(Me.GroupBox1, "GroupBox1")
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.TabStop = False
        '
        'Label9
        '
        resources.ApplyResources(Me.Label9, "Label9")
        Me.Label9.Name = "Label9"
        '
        'POBName
        '
        resources.ApplyResources(Me.POBName, "POBName")
        Me.POBName.Name = "POBName"
        '
        'Label2
        '
        resources.ApplyResources(Me.Label2, "Label2")
        Me.Label2.Name = "Label2"
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'PickPOBButton
        '
        resources.ApplyResources(Me.PickPOBButton, "PickPOBButton")
        Me.PickPOBButton.Name = "PickPOBButton"
        Me.PickPOBButton.UseVisualStyleBackColor = True
        '
        'POBEast
        '
        resources.ApplyResources(Me.POBEast, "POBEast")
        Me.POBEast.Name = "POBEast"
        '
        'POBNorth
        '
        resources.ApplyResources(Me.POBNorth, "POBNorth")
        Me.POBNorth.Name = "POBNorth"
        '
        'POBText
        '
        resources.ApplyResources(Me.POBText, "POBText")
        Me.POBText.Name = "POBText"
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.Button1)
        Me.GroupBox3.Controls.Add(Me.Button3)
        Me.GroupBox3.Controls.Add(Me.Label5)
        Me.GroupBox3.Controls.Add(Me.TextBox6)
        Me.GroupBox3.Controls.Add(Me.Button2)
        Me.GroupBox3.Controls.Add(Me.Label4)
        Me.GroupBox3.Controls.Add(Me.TextBox5)
        Me.GroupBox3.Controls.Add(Me.Label3)
        Me.GroupBox3.Controls.Add(Me.TextBox4)
        Me.GroupBox3.Controls.Add(Me.CheckBox2)
        resources.ApplyResources(Me.GroupBox3, "GroupBox3")
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.TabStop = False
        '
        'Button1
        '
        resources.ApplyResources(Me.Button1, "Button1")
        Me.Button1.Name = "Button1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button3
        '
        resources.ApplyResources(Me.Button3, "Button3")
        Me.Button3.Name = "Button3"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Label5
        '
        resources.ApplyResources(Me.Label5, "Label5")
        Me.Label5.Name = "Label5"
        '
        'TextBox6
        '
        resources.ApplyResources(Me.TextBox6, "TextBox6")
        Me.TextBox6.Name = "TextBox6"
        '
        'Button2
        '
        resources.ApplyResources(Me.Button2, "Button2")
        Me.Button2.Name = "Button2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Label4
        '
        resources.ApplyResources(Me.Label4, "Label4")
        Me.Label4.Name = "Label4"
        '
        'TextBox5
        '
        resources.ApplyResources(Me.TextBox5, "TextBox5")
        Me.TextBox5.Name = "TextBox5"
        '
        'Label3
        '
        resources.ApplyResources(Me.Label3, "Label3")
        Me.Label3.Name = "Label3"
        '
        'TextBox4
        '
        resources.ApplyResources(Me.TextBox4, "TextBox4")
        Me.TextBox4.Name = "TextBox4"
        '
        'CheckBox2
        '
        resources.ApplyResources(Me.CheckBox2, "CheckBox2")
        Me.CheckBox2.Name = "CheckBox2"
        Me.CheckBox2.UseVisualStyleBackColor = True
        '
        'ClosureLabel
        '
        resources.ApplyResources(Me.ClosureLabel, "ClosureLabel")
        Me.ClosureLabel.Name = "ClosureLabel"
        '
        'ControlPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.ClosureLabel)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.POCGroupBox)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.TraverseToolStrip)
        Me.Name = "ControlPage"
        Me.TraverseToolStrip.ResumeLayout(False)
        Me.TraverseToolStrip.PerformLayout()
        Me.POCGroupBox.ResumeLayout(False)
        Me.POCGroupBox.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents TraverseToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CreateFromPolyline As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveAsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SettingsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CheckButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ClosedCheckBox As System.Windows.Forms.CheckBox
    Friend WithEvents POCGroupBox As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents CheckBox2 As System.Windows.Forms.CheckBox
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents POCText As System.Windows.Forms.TextBox
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents POCNorth As System.Windows.Forms.TextBox
    Friend WithEvents PickPOCButton As System.Windows.Forms.Button
    Friend WithEvents POCEast As System.Windows.Forms.TextBox
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents PickPOBButton As System.Windows.Forms.Button
    Friend WithEvents POBEast As System.Windows.Forms.TextBox
    Friend WithEvents POBNorth As System.Windows.Forms.TextBox
    Friend WithEvents POBText As System.Windows.Forms.TextBox
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents TextBox6 As System.Windows.Forms.TextBox
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents TextBox5 As System.Windows.Forms.TextBox
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents TextBox4 As System.Windows.Forms.TextBox
    Friend WithEvents POBName As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Label10 As Label
    Friend WithEvents POCName As TextBox
    Friend WithEvents ClosureLabel As Label
    Friend WithEvents ClearPOC As Button
    Friend WithEvents Button1 As Button
End Class
