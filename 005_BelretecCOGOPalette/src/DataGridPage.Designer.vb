<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DataGridPage
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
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
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DataGridPage))
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TraverseToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenButton = New System.Windows.Forms.ToolStripButton()
        Me.CreateFromPolyline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveAsButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator3 = New System.Windows.Forms.ToolStripSeparator()
        Me.AddPolylineButton = New System.Windows.Forms.ToolStripButton()
        Me.AddCogoPointsButton = New System.Windows.Forms.ToolStripButton()
        Me.FilePathLabel = New System.Windows.Forms.ToolStripLabel()
        Me.HelpButton = New System.Windows.Forms.ToolStripButton()
        Me.ContextMenuStripRow = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.TSM_CommandLine = New System.Windows.Forms.ToolStripMenuItem()
        Me.PickBearingAndDistanceMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.InsertBeforeToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.InsertAfterToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.DeleteRowToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator4 = New System.Windows.Forms.ToolStripSeparator()
        Me.MoveUpToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MoveDownToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator5 = New System.Windows.Forms.ToolStripSeparator()
        Me.ImportGraphicsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator7 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowColumnMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ContextMenuStripShowColumn = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.ShowColumnCheckItem_Side = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Angle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Direction = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Distance = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Length = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Location = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Reverse = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator8 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowColumnCheckItem_RadialAngle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Radius = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_DeltaAngle = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_ArcLength = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Center = New System.Windows.Forms.ToolStripMenuItem()
        Me.ShowColumnCheckItem_Flip = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator9 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowColumnCheckItem_CogoPoint = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator10 = New System.Windows.Forms.ToolStripSeparator()
        Me.ShowColumnMenuItem_Apply = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton2 = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripButton3 = New System.Windows.Forms.ToolStripButton()
        Me.PickerButton = New System.Windows.Forms.Button()
        Me.DataEntryGrid = New BelretecCOGOPalette.NumberedDataGrid(Me.components)
        Me.ColumnSide = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.ColumnDirection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBearing = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistanceFormated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLocation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnReverse = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnRadialAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRadius = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnArcLength = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRadialLocation = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFlipRadius = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.ColumnPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnHandle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEndPoint = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnEndDirection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTurnedAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnControl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnObject = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TraverseToolStrip.SuspendLayout()
        Me.ContextMenuStripRow.SuspendLayout()
        Me.ContextMenuStripShowColumn.SuspendLayout()
        CType(Me.DataEntryGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'Label1
        '
        resources.ApplyResources(Me.Label1, "Label1")
        Me.Label1.Name = "Label1"
        '
        'TraverseToolStrip
        '
        Me.TraverseToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.TraverseToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TraverseToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.CreateFromPolyline, Me.ToolStripSeparator6, Me.SaveButton, Me.SaveAsButton, Me.ToolStripSeparator1, Me.RefreshButton, Me.ToolStripSeparator3, Me.AddPolylineButton, Me.AddCogoPointsButton, Me.FilePathLabel, Me.HelpButton})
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
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        resources.ApplyResources(Me.ToolStripSeparator1, "ToolStripSeparator1")
        '
        'RefreshButton
        '
        Me.RefreshButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.RefreshButton, "RefreshButton")
        Me.RefreshButton.Name = "RefreshButton"
        '
        'ToolStripSeparator3
        '
        Me.ToolStripSeparator3.Name = "ToolStripSeparator3"
        resources.ApplyResources(Me.ToolStripSeparator3, "ToolStripSeparator3")
        '
        'AddPolylineButton
        '
        Me.AddPolylineButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.AddPolylineButton, "AddPolylineButton")
        Me.AddPolylineButton.Name = "AddPolylineButton"
        '
        'AddCogoPointsButton
        '
        Me.AddCogoPointsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.AddCogoPointsButton, "AddCogoPointsButton")
        Me.AddCogoPointsButton.Name = "AddCogoPointsButton"
        '
        'FilePathLabel
        '
        Me.FilePathLabel.Name = "FilePathLabel"
        resources.ApplyResources(Me.FilePathLabel, "FilePathLabel")
        '
        'HelpButton
        '
        Me.HelpButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpButton.Image = Global.BelretecCOGOPalette.My.Resources.Resources.Help
        resources.ApplyResources(Me.HelpButton, "HelpButton")
        Me.HelpButton.Name = "HelpButton"
        '
        'ContextMenuStripRow
        '
        Me.ContextMenuStripRow.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.TSM_CommandLine, Me.PickBearingAndDistanceMenu, Me.ToolStripSeparator2, Me.InsertBeforeToolStripMenuItem, Me.InsertAfterToolStripMenuItem, Me.DeleteRowToolStripMenuItem, Me.ToolStripSeparator4, Me.MoveUpToolStripMenuItem, Me.MoveDownToolStripMenuItem, Me.ToolStripSeparator5, Me.ImportGraphicsToolStripMenuItem, Me.ToolStripSeparator7, Me.ShowColumnMenuItem})
        Me.ContextMenuStripRow.Name = "ContextMenuStrip1"
        resources.ApplyResources(Me.ContextMenuStripRow, "ContextMenuStripRow")
        '
        'TSM_CommandLine
        '
        Me.TSM_CommandLine.Name = "TSM_CommandLine"
        resources.ApplyResources(Me.TSM_CommandLine, "TSM_CommandLine")
        '
        'PickBearingAndDistanceMenu
        '
        Me.PickBearingAndDistanceMenu.Name = "PickBearingAndDistanceMenu"
        resources.ApplyResources(Me.PickBearingAndDistanceMenu, "PickBearingAndDistanceMenu")
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        resources.ApplyResources(Me.ToolStripSeparator2, "ToolStripSeparator2")
        '
        'InsertBeforeToolStripMenuItem
        '
        Me.InsertBeforeToolStripMenuItem.Name = "InsertBeforeToolStripMenuItem"
        resources.ApplyResources(Me.InsertBeforeToolStripMenuItem, "InsertBeforeToolStripMenuItem")
        '
        'InsertAfterToolStripMenuItem
        '
        Me.InsertAfterToolStripMenuItem.Name = "InsertAfterToolStripMenuItem"
        resources.ApplyResources(Me.InsertAfterToolStripMenuItem, "InsertAfterToolStripMenuItem")
        '
        'DeleteRowToolStripMenuItem
        '
        Me.DeleteRowToolStripMenuItem.Name = "DeleteRowToolStripMenuItem"
        resources.ApplyResources(Me.DeleteRowToolStripMenuItem, "DeleteRowToolStripMenuItem")
        '
        'ToolStripSeparator4
        '
        Me.ToolStripSeparator4.Name = "ToolStripSeparator4"
        resources.ApplyResources(Me.ToolStripSeparator4, "ToolStripSeparator4")
        '
        'MoveUpToolStripMenuItem
        '
        Me.MoveUpToolStripMenuItem.Name = "MoveUpToolStripMenuItem"
        resources.ApplyResources(Me.MoveUpToolStripMenuItem, "MoveUpToolStripMenuItem")
        '
        'MoveDownToolStripMenuItem
        '
        Me.MoveDownToolStripMenuItem.Name = "MoveDownToolStripMenuItem"
        resources.ApplyResources(Me.MoveDownToolStripMenuItem, "MoveDownToolStripMenuItem")
        '
        'ToolStripSeparator5
        '
        Me.ToolStripSeparator5.Name = "ToolStripSeparator5"
        resources.ApplyResources(Me.ToolStripSeparator5, "ToolStripSeparator5")
        '
        'ImportGraphicsToolStripMenuItem
        '
        Me.ImportGraphicsToolStripMenuItem.Name = "ImportGraphicsToolStripMenuItem"
        resources.ApplyResources(Me.ImportGraphicsToolStripMenuItem, "ImportGraphicsToolStripMenuItem")
        '
        'ToolStripSeparator7
        '
        Me.ToolStripSeparator7.Name = "ToolStripSeparator7"
        resources.ApplyResources(Me.ToolStripSeparator7, "ToolStripSeparator7")
        '
        'ShowColumnMenuItem
        '
        Me.ShowColumnMenuItem.DropDown = Me.ContextMenuStripShowColumn
        Me.ShowColumnMenuItem.Name = "ShowColumnMenuItem"
        resources.ApplyResources(Me.ShowColumnMenuItem, "ShowColumnMenuItem")
        '
        'ContextMenuStripShowColumn
        '
        Me.ContextMenuStripShowColumn.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ShowColumnCheckItem_Side, Me.ShowColumnCheckItem_Angle, Me.ShowColumnCheckItem_Direction, Me.ShowColumnCheckItem_Distance, Me.ShowColumnCheckItem_Length, Me.ShowColumnCheckItem_Location, Me.ShowColumnCheckItem_Reverse, Me.ToolStripSeparator8, Me.ShowColumnCheckItem_RadialAngle, Me.ShowColumnCheckItem_Radius, Me.ShowColumnCheckItem_DeltaAngle, Me.ShowColumnCheckItem_ArcLength, Me.ShowColumnCheckItem_Center, Me.ShowColumnCheckItem_Flip, Me.ToolStripSeparator9, Me.ShowColumnCheckItem_CogoPoint, Me.ToolStripSeparator10, Me.ShowColumnMenuItem_Apply})
        Me.ContextMenuStripShowColumn.Name = "ContextMenuStripShowColumn"
        Me.ContextMenuStripShowColumn.OwnerItem = Me.ShowColumnMenuItem
        Me.ContextMenuStripShowColumn.ShowCheckMargin = True
        Me.ContextMenuStripShowColumn.ShowImageMargin = False
        resources.ApplyResources(Me.ContextMenuStripShowColumn, "ContextMenuStripShowColumn")
        '
        'ShowColumnCheckItem_Side
        '
        Me.ShowColumnCheckItem_Side.Checked = True
        Me.ShowColumnCheckItem_Side.CheckOnClick = True
        Me.ShowColumnCheckItem_Side.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ShowColumnCheckItem_Side, "ShowColumnCheckItem_Side")
        Me.ShowColumnCheckItem_Side.Name = "ShowColumnCheckItem_Side"
        '
        'ShowColumnCheckItem_Angle
        '
        Me.ShowColumnCheckItem_Angle.Checked = True
        Me.ShowColumnCheckItem_Angle.CheckOnClick = True
        Me.ShowColumnCheckItem_Angle.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ShowColumnCheckItem_Angle, "ShowColumnCheckItem_Angle")
        Me.ShowColumnCheckItem_Angle.Name = "ShowColumnCheckItem_Angle"
        '
        'ShowColumnCheckItem_Direction
        '
        Me.ShowColumnCheckItem_Direction.Checked = True
        Me.ShowColumnCheckItem_Direction.CheckOnClick = True
        Me.ShowColumnCheckItem_Direction.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Direction.Name = "ShowColumnCheckItem_Direction"
        resources.ApplyResources(Me.ShowColumnCheckItem_Direction, "ShowColumnCheckItem_Direction")
        '
        'ShowColumnCheckItem_Distance
        '
        Me.ShowColumnCheckItem_Distance.Checked = True
        Me.ShowColumnCheckItem_Distance.CheckOnClick = True
        Me.ShowColumnCheckItem_Distance.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ShowColumnCheckItem_Distance, "ShowColumnCheckItem_Distance")
        Me.ShowColumnCheckItem_Distance.Name = "ShowColumnCheckItem_Distance"
        '
        'ShowColumnCheckItem_Length
        '
        Me.ShowColumnCheckItem_Length.Checked = True
        Me.ShowColumnCheckItem_Length.CheckOnClick = True
        Me.ShowColumnCheckItem_Length.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Length.Name = "ShowColumnCheckItem_Length"
        resources.ApplyResources(Me.ShowColumnCheckItem_Length, "ShowColumnCheckItem_Length")
        '
        'ShowColumnCheckItem_Location
        '
        Me.ShowColumnCheckItem_Location.Checked = True
        Me.ShowColumnCheckItem_Location.CheckOnClick = True
        Me.ShowColumnCheckItem_Location.CheckState = System.Windows.Forms.CheckState.Checked
        resources.ApplyResources(Me.ShowColumnCheckItem_Location, "ShowColumnCheckItem_Location")
        Me.ShowColumnCheckItem_Location.Name = "ShowColumnCheckItem_Location"
        '
        'ShowColumnCheckItem_Reverse
        '
        Me.ShowColumnCheckItem_Reverse.Checked = True
        Me.ShowColumnCheckItem_Reverse.CheckOnClick = True
        Me.ShowColumnCheckItem_Reverse.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Reverse.Name = "ShowColumnCheckItem_Reverse"
        resources.ApplyResources(Me.ShowColumnCheckItem_Reverse, "ShowColumnCheckItem_Reverse")
        '
        'ToolStripSeparator8
        '
        Me.ToolStripSeparator8.Name = "ToolStripSeparator8"
        resources.ApplyResources(Me.ToolStripSeparator8, "ToolStripSeparator8")
        '
        'ShowColumnCheckItem_RadialAngle
        '
        Me.ShowColumnCheckItem_RadialAngle.Checked = True
        Me.ShowColumnCheckItem_RadialAngle.CheckOnClick = True
        Me.ShowColumnCheckItem_RadialAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_RadialAngle.Name = "ShowColumnCheckItem_RadialAngle"
        resources.ApplyResources(Me.ShowColumnCheckItem_RadialAngle, "ShowColumnCheckItem_RadialAngle")
        '
        'ShowColumnCheckItem_Radius
        '
        Me.ShowColumnCheckItem_Radius.Checked = True
        Me.ShowColumnCheckItem_Radius.CheckOnClick = True
        Me.ShowColumnCheckItem_Radius.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Radius.Name = "ShowColumnCheckItem_Radius"
        resources.ApplyResources(Me.ShowColumnCheckItem_Radius, "ShowColumnCheckItem_Radius")
        '
        'ShowColumnCheckItem_DeltaAngle
        '
        Me.ShowColumnCheckItem_DeltaAngle.Checked = True
        Me.ShowColumnCheckItem_DeltaAngle.CheckOnClick = True
        Me.ShowColumnCheckItem_DeltaAngle.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_DeltaAngle.Name = "ShowColumnCheckItem_DeltaAngle"
        resources.ApplyResources(Me.ShowColumnCheckItem_DeltaAngle, "ShowColumnCheckItem_DeltaAngle")
        '
        'ShowColumnCheckItem_ArcLength
        '
        Me.ShowColumnCheckItem_ArcLength.Checked = True
        Me.ShowColumnCheckItem_ArcLength.CheckOnClick = True
        Me.ShowColumnCheckItem_ArcLength.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_ArcLength.Name = "ShowColumnCheckItem_ArcLength"
        resources.ApplyResources(Me.ShowColumnCheckItem_ArcLength, "ShowColumnCheckItem_ArcLength")
        '
        'ShowColumnCheckItem_Center
        '
        Me.ShowColumnCheckItem_Center.Checked = True
        Me.ShowColumnCheckItem_Center.CheckOnClick = True
        Me.ShowColumnCheckItem_Center.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Center.Name = "ShowColumnCheckItem_Center"
        resources.ApplyResources(Me.ShowColumnCheckItem_Center, "ShowColumnCheckItem_Center")
        '
        'ShowColumnCheckItem_Flip
        '
        Me.ShowColumnCheckItem_Flip.Checked = True
        Me.ShowColumnCheckItem_Flip.CheckOnClick = True
        Me.ShowColumnCheckItem_Flip.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_Flip.Name = "ShowColumnCheckItem_Flip"
        resources.ApplyResources(Me.ShowColumnCheckItem_Flip, "ShowColumnCheckItem_Flip")
        '
        'ToolStripSeparator9
        '
        Me.ToolStripSeparator9.Name = "ToolStripSeparator9"
        resources.ApplyResources(Me.ToolStripSeparator9, "ToolStripSeparator9")
        '
        'ShowColumnCheckItem_CogoPoint
        '
        Me.ShowColumnCheckItem_CogoPoint.Checked = True
        Me.ShowColumnCheckItem_CogoPoint.CheckOnClick = True
        Me.ShowColumnCheckItem_CogoPoint.CheckState = System.Windows.Forms.CheckState.Checked
        Me.ShowColumnCheckItem_CogoPoint.Name = "ShowColumnCheckItem_CogoPoint"
        resources.ApplyResources(Me.ShowColumnCheckItem_CogoPoint, "ShowColumnCheckItem_CogoPoint")
        '
        'ToolStripSeparator10
        '
        Me.ToolStripSeparator10.Name = "ToolStripSeparator10"
        resources.ApplyResources(Me.ToolStripSeparator10, "ToolStripSeparator10")
        '
        'ShowColumnMenuItem_Apply
        '
        Me.ShowColumnMenuItem_Apply.Name = "ShowColumnMenuItem_Apply"
        resources.ApplyResources(Me.ShowColumnMenuItem_Apply, "ShowColumnMenuItem_Apply")
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton1, "ToolStripButton1")
        Me.ToolStripButton1.Name = "ToolStripButton1"
        '
        'ToolStripButton2
        '
        Me.ToolStripButton2.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton2, "ToolStripButton2")
        Me.ToolStripButton2.Name = "ToolStripButton2"
        '
        'ToolStripButton3
        '
        Me.ToolStripButton3.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        resources.ApplyResources(Me.ToolStripButton3, "ToolStripButton3")
        Me.ToolStripButton3.Name = "ToolStripButton3"
        '
        'PickerButton
        '
        resources.ApplyResources(Me.PickerButton, "PickerButton")
        Me.PickerButton.Name = "PickerButton"
        Me.PickerButton.UseVisualStyleBackColor = True
        '
        'DataEntryGrid
        '
        Me.DataEntryGrid.AllowUserToResizeRows = False
        DataGridViewCellStyle5.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.DataEntryGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle5
        resources.ApplyResources(Me.DataEntryGrid, "DataEntryGrid")
        Me.DataEntryGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataEntryGrid.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        DataGridViewCellStyle1.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomCenter
        DataGridViewCellStyle1.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle1.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle1.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle1.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle1.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataEntryGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle1
        Me.DataEntryGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.DataEntryGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnSide, Me.ColumnDirection, Me.ColumnBearing, Me.ColumnDistance, Me.ColumnDistanceFormated, Me.ColumnLocation, Me.ColumnReverse, Me.ColumnRadialAngle, Me.ColumnRadius, Me.ColumnAngle, Me.ColumnArcLength, Me.ColumnRadialLocation, Me.ColumnFlipRadius, Me.ColumnPoint, Me.ColumnHandle, Me.ColumnEndPoint, Me.ColumnEndDirection, Me.ColumnTurnedAngle, Me.ColumnControl, Me.ColumnObject})
        Me.DataEntryGrid.ContextMenuStrip = Me.ContextMenuStripRow
        Me.DataEntryGrid.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataEntryGrid.EnableHeadersVisualStyles = False
        Me.DataEntryGrid.Name = "DataEntryGrid"
        Me.DataEntryGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.DataEntryGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.DataEntryGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        '
        'ColumnSide
        '
        Me.ColumnSide.AutoSizeMode = System.Windows.Forms.DataGridViewAutoSizeColumnMode.AllCells
        Me.ColumnSide.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnSide, "ColumnSide")
        Me.ColumnSide.Items.AddRange(New Object() {"Point", "Line", "Arc", "Side Shot"})
        Me.ColumnSide.Name = "ColumnSide"
        Me.ColumnSide.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'ColumnDirection
        '
        Me.ColumnDirection.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnDirection, "ColumnDirection")
        Me.ColumnDirection.Name = "ColumnDirection"
        Me.ColumnDirection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnBearing
        '
        DataGridViewCellStyle3.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle3.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle3.ForeColor = System.Drawing.Color.Gray
        Me.ColumnBearing.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColumnBearing.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnBearing, "ColumnBearing")
        Me.ColumnBearing.Name = "ColumnBearing"
        Me.ColumnBearing.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDistance
        '
        Me.ColumnDistance.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnDistance, "ColumnDistance")
        Me.ColumnDistance.Name = "ColumnDistance"
        Me.ColumnDistance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDistanceFormated
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle4.BackColor = System.Drawing.Color.White
        DataGridViewCellStyle4.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Italic, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle4.ForeColor = System.Drawing.Color.Gray
        DataGridViewCellStyle4.NullValue = Nothing
        Me.ColumnDistanceFormated.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColumnDistanceFormated.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnDistanceFormated, "ColumnDistanceFormated")
        Me.ColumnDistanceFormated.Name = "ColumnDistanceFormated"
        Me.ColumnDistanceFormated.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnLocation
        '
        Me.ColumnLocation.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnLocation, "ColumnLocation")
        Me.ColumnLocation.Name = "ColumnLocation"
        Me.ColumnLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnReverse
        '
        Me.ColumnReverse.FillWeight = 7.0!
        resources.ApplyResources(Me.ColumnReverse, "ColumnReverse")
        Me.ColumnReverse.Name = "ColumnReverse"
        '
        'ColumnRadialAngle
        '
        Me.ColumnRadialAngle.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnRadialAngle, "ColumnRadialAngle")
        Me.ColumnRadialAngle.Name = "ColumnRadialAngle"
        Me.ColumnRadialAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnRadius
        '
        Me.ColumnRadius.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnRadius, "ColumnRadius")
        Me.ColumnRadius.Name = "ColumnRadius"
        Me.ColumnRadius.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnAngle
        '
        Me.ColumnAngle.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnAngle, "ColumnAngle")
        Me.ColumnAngle.Name = "ColumnAngle"
        Me.ColumnAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnArcLength
        '
        Me.ColumnArcLength.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnArcLength, "ColumnArcLength")
        Me.ColumnArcLength.Name = "ColumnArcLength"
        Me.ColumnArcLength.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnRadialLocation
        '
        Me.ColumnRadialLocation.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnRadialLocation, "ColumnRadialLocation")
        Me.ColumnRadialLocation.Name = "ColumnRadialLocation"
        Me.ColumnRadialLocation.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnFlipRadius
        '
        Me.ColumnFlipRadius.FillWeight = 6.0!
        resources.ApplyResources(Me.ColumnFlipRadius, "ColumnFlipRadius")
        Me.ColumnFlipRadius.Name = "ColumnFlipRadius"
        '
        'ColumnPoint
        '
        Me.ColumnPoint.FillWeight = 10.0!
        resources.ApplyResources(Me.ColumnPoint, "ColumnPoint")
        Me.ColumnPoint.Name = "ColumnPoint"
        Me.ColumnPoint.ReadOnly = True
        Me.ColumnPoint.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnHandle
        '
        Me.ColumnHandle.FillWeight = 24.91537!
        resources.ApplyResources(Me.ColumnHandle, "ColumnHandle")
        Me.ColumnHandle.Name = "ColumnHandle"
        Me.ColumnHandle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnEndPoint
        '
        Me.ColumnEndPoint.FillWeight = 46.59805!
        resources.ApplyResources(Me.ColumnEndPoint, "ColumnEndPoint")
        Me.ColumnEndPoint.Name = "ColumnEndPoint"
        Me.ColumnEndPoint.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnEndDirection
        '
        Me.ColumnEndDirection.FillWeight = 46.59805!
        resources.ApplyResources(Me.ColumnEndDirection, "ColumnEndDirection")
        Me.ColumnEndDirection.Name = "ColumnEndDirection"
        Me.ColumnEndDirection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnTurnedAngle
        '
        Me.ColumnTurnedAngle.FillWeight = 46.59805!
        resources.ApplyResources(Me.ColumnTurnedAngle, "ColumnTurnedAngle")
        Me.ColumnTurnedAngle.Name = "ColumnTurnedAngle"
        Me.ColumnTurnedAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnControl
        '
        Me.ColumnControl.FillWeight = 46.59805!
        resources.ApplyResources(Me.ColumnControl, "ColumnControl")
        Me.ColumnControl.Name = "ColumnControl"
        Me.ColumnControl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnObject
        '
        Me.ColumnObject.FillWeight = 93.61567!
        resources.ApplyResources(Me.ColumnObject, "ColumnObject")
        Me.ColumnObject.Name = "ColumnObject"
        '
        'DataGridPage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.PickerButton)
        Me.Controls.Add(Me.DataEntryGrid)
        Me.Controls.Add(Me.TraverseToolStrip)
        Me.Controls.Add(Me.Label1)
        Me.Name = "DataGridPage"
        Me.TraverseToolStrip.ResumeLayout(False)
        Me.TraverseToolStrip.PerformLayout()
        Me.ContextMenuStripRow.ResumeLayout(False)
        Me.ContextMenuStripShowColumn.ResumeLayout(False)
        CType(Me.DataEntryGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents TraverseToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CreateFromPolyline As System.Windows.Forms.ToolStripButton

    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveAsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ContextMenuStripRow As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents PickBearingAndDistanceMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripButton2 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MoveUpToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents MoveDownToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertBeforeToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents InsertAfterToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator4 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DeleteRowToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripButton3 As System.Windows.Forms.ToolStripButton
    Friend WithEvents PickerButton As System.Windows.Forms.Button
    Friend WithEvents TSM_CommandLine As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ImportGraphicsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents DataEntryGrid As BelretecCOGOPalette.NumberedDataGrid
    Friend WithEvents FilePathLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents ToolStripSeparator3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AddPolylineButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddCogoPointsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents HelpButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowColumnMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ContextMenuStripShowColumn As System.Windows.Forms.ContextMenuStrip
    Friend WithEvents ShowColumnCheckItem_Side As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Angle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Direction As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Distance As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Length As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Location As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Reverse As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_RadialAngle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Radius As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_DeltaAngle As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_ArcLength As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Center As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_Flip As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ShowColumnCheckItem_CogoPoint As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripSeparator8 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator9 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripSeparator10 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ShowColumnMenuItem_Apply As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ColumnSide As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents ColumnDirection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnBearing As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDistanceFormated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnReverse As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnRadialAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRadius As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnArcLength As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRadialLocation As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFlipRadius As System.Windows.Forms.DataGridViewCheckBoxColumn
    Friend WithEvents ColumnPoint As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnHandle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEndPoint As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnEndDirection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTurnedAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnControl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnObject As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
