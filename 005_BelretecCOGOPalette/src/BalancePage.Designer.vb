<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class BalancePage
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
        Dim DataGridViewCellStyle1 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle2 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle10 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle3 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle4 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle5 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle6 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle7 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle11 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle12 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle9 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle13 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle14 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle15 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim DataGridViewCellStyle16 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(BalancePage))
        Me.ClosureLabel = New System.Windows.Forms.Label()
        Me.BalanceDropDown = New System.Windows.Forms.ComboBox()
        Me.CheckBoxAngularBalance = New System.Windows.Forms.CheckBox()
        Me.TraverseToolStrip = New System.Windows.Forms.ToolStrip()
        Me.NewButton = New System.Windows.Forms.ToolStripButton()
        Me.OpenButton = New System.Windows.Forms.ToolStripButton()
        Me.CreateFromPolyline = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator6 = New System.Windows.Forms.ToolStripSeparator()
        Me.SaveButton = New System.Windows.Forms.ToolStripButton()
        Me.SaveAsButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RefreshButton = New System.Windows.Forms.ToolStripButton()
        Me.AddPolylineButton = New System.Windows.Forms.ToolStripButton()
        Me.AddCogoPointsButton = New System.Windows.Forms.ToolStripButton()
        Me.HelpButton = New System.Windows.Forms.ToolStripButton()
        Me.TraverseGrid = New BelretecCOGOPalette.NumberedDataGrid(Me.components)
        Me.ColumnSide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnControl = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnBearing = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistanceFormated = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLength = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Point = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnPointDescription = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnXY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnLat = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDept = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAzimuth = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnTurnedAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDeltaX = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDeltaY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDeltaDirection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnDeltaInteriorAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOrgXY = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOrgDirection = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOrgDistance = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnAngle = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnFlip = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnRadius = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColumnOrgSide = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.TraverseToolStrip.SuspendLayout()
        CType(Me.TraverseGrid, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ClosureLabel
        '
        resources.ApplyResources(Me.ClosureLabel, "ClosureLabel")
        Me.ClosureLabel.Name = "ClosureLabel"
        '
        'BalanceDropDown
        '
        Me.BalanceDropDown.AutoCompleteCustomSource.AddRange(New String() {resources.GetString("BalanceDropDown.AutoCompleteCustomSource"), resources.GetString("BalanceDropDown.AutoCompleteCustomSource1"), resources.GetString("BalanceDropDown.AutoCompleteCustomSource2")})
        Me.BalanceDropDown.FormattingEnabled = True
        Me.BalanceDropDown.Items.AddRange(New Object() {resources.GetString("BalanceDropDown.Items"), resources.GetString("BalanceDropDown.Items1"), resources.GetString("BalanceDropDown.Items2"), resources.GetString("BalanceDropDown.Items3"), resources.GetString("BalanceDropDown.Items4")})
        resources.ApplyResources(Me.BalanceDropDown, "BalanceDropDown")
        Me.BalanceDropDown.Name = "BalanceDropDown"
        '
        'CheckBoxAngularBalance
        '
        resources.ApplyResources(Me.CheckBoxAngularBalance, "CheckBoxAngularBalance")
        Me.CheckBoxAngularBalance.Name = "CheckBoxAngularBalance"
        Me.CheckBoxAngularBalance.UseVisualStyleBackColor = True
        '
        'TraverseToolStrip
        '
        Me.TraverseToolStrip.BackColor = System.Drawing.Color.FromArgb(CType(CType(92, Byte), Integer), CType(CType(92, Byte), Integer), CType(CType(92, Byte), Integer))
        Me.TraverseToolStrip.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.TraverseToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.NewButton, Me.OpenButton, Me.CreateFromPolyline, Me.ToolStripSeparator6, Me.SaveButton, Me.SaveAsButton, Me.ToolStripSeparator1, Me.RefreshButton, Me.AddPolylineButton, Me.AddCogoPointsButton, Me.HelpButton})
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
        'AddPolylineButton
        '
        resources.ApplyResources(Me.AddPolylineButton, "AddPolylineButton")
        Me.AddPolylineButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddPolylineButton.Name = "AddPolylineButton"
        '
        'AddCogoPointsButton
        '
        resources.ApplyResources(Me.AddCogoPointsButton, "AddCogoPointsButton")
        Me.AddCogoPointsButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AddCogoPointsButton.Name = "AddCogoPointsButton"
        '
        'HelpButton
        '
        Me.HelpButton.Alignment = System.Windows.Forms.ToolStripItemAlignment.Right
        Me.HelpButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.HelpButton.Image = My.Resources.Resources.Help
        resources.ApplyResources(Me.HelpButton, "HelpButton")
        Me.HelpButton.Name = "HelpButton"
        '
        'TraverseGrid
        '
        Me.TraverseGrid.AllowUserToAddRows = False
        Me.TraverseGrid.AllowUserToDeleteRows = False
        Me.TraverseGrid.AllowUserToResizeRows = False
        DataGridViewCellStyle1.BackColor = System.Drawing.Color.FromArgb(CType(CType(192, Byte), Integer), CType(CType(255, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.TraverseGrid.AlternatingRowsDefaultCellStyle = DataGridViewCellStyle1
        resources.ApplyResources(Me.TraverseGrid, "TraverseGrid")
        Me.TraverseGrid.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.TraverseGrid.BackgroundColor = System.Drawing.SystemColors.ButtonFace
        DataGridViewCellStyle2.Alignment = System.Windows.Forms.DataGridViewContentAlignment.BottomCenter
        DataGridViewCellStyle2.BackColor = System.Drawing.SystemColors.Control
        DataGridViewCellStyle2.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle2.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle2.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle2.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle2.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TraverseGrid.ColumnHeadersDefaultCellStyle = DataGridViewCellStyle2
        Me.TraverseGrid.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.DisableResizing
        Me.TraverseGrid.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColumnSide, Me.ColumnControl, Me.ColumnBearing, Me.ColumnDistanceFormated, Me.ColumnLength, Me.Point, Me.ColumnPointDescription, Me.ColumnXY, Me.ColumnLat, Me.ColumnDept, Me.ColumnAzimuth, Me.ColumnTurnedAngle, Me.ColumnDeltaX, Me.ColumnDeltaY, Me.ColumnDeltaDirection, Me.ColumnDistance, Me.ColumnDeltaInteriorAngle, Me.ColumnOrgXY, Me.ColumnOrgDirection, Me.ColumnOrgDistance, Me.ColumnAngle, Me.ColumnFlip, Me.ColumnRadius, Me.ColumnOrgSide})
        Me.TraverseGrid.EnableHeadersVisualStyles = False
        Me.TraverseGrid.Name = "TraverseGrid"
        Me.TraverseGrid.RowHeadersBorderStyle = System.Windows.Forms.DataGridViewHeaderBorderStyle.[Single]
        DataGridViewCellStyle10.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle10.BackColor = System.Drawing.SystemColors.ButtonHighlight
        DataGridViewCellStyle10.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle10.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle10.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle10.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle10.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.TraverseGrid.RowHeadersDefaultCellStyle = DataGridViewCellStyle10
        Me.TraverseGrid.RowHeadersWidthSizeMode = System.Windows.Forms.DataGridViewRowHeadersWidthSizeMode.DisableResizing
        '
        'ColumnSide
        '
        DataGridViewCellStyle3.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        Me.ColumnSide.DefaultCellStyle = DataGridViewCellStyle3
        Me.ColumnSide.FillWeight = 111.9423!
        resources.ApplyResources(Me.ColumnSide, "ColumnSide")
        Me.ColumnSide.Name = "ColumnSide"
        Me.ColumnSide.ReadOnly = True
        Me.ColumnSide.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnSide.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnControl
        '
        DataGridViewCellStyle4.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnControl.DefaultCellStyle = DataGridViewCellStyle4
        Me.ColumnControl.FillWeight = 112.8002!
        resources.ApplyResources(Me.ColumnControl, "ColumnControl")
        Me.ColumnControl.Name = "ColumnControl"
        Me.ColumnControl.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnBearing
        '
        DataGridViewCellStyle5.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnBearing.DefaultCellStyle = DataGridViewCellStyle5
        Me.ColumnBearing.FillWeight = 113.7019!
        resources.ApplyResources(Me.ColumnBearing, "ColumnBearing")
        Me.ColumnBearing.Name = "ColumnBearing"
        Me.ColumnBearing.ReadOnly = True
        Me.ColumnBearing.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDistanceFormated
        '
        DataGridViewCellStyle6.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        DataGridViewCellStyle6.NullValue = Nothing
        Me.ColumnDistanceFormated.DefaultCellStyle = DataGridViewCellStyle6
        Me.ColumnDistanceFormated.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnDistanceFormated, "ColumnDistanceFormated")
        Me.ColumnDistanceFormated.Name = "ColumnDistanceFormated"
        Me.ColumnDistanceFormated.ReadOnly = True
        Me.ColumnDistanceFormated.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnLength
        '
        DataGridViewCellStyle7.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnLength.DefaultCellStyle = DataGridViewCellStyle7
        Me.ColumnLength.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnLength, "ColumnLength")
        Me.ColumnLength.Name = "ColumnLength"
        Me.ColumnLength.ReadOnly = True
        Me.ColumnLength.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'Point
        '
        Me.Point.FillWeight = 97.73471!
        resources.ApplyResources(Me.Point, "Point")
        Me.Point.Name = "Point"
        Me.Point.ReadOnly = True
        Me.Point.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnPointDescription
        '
        Me.ColumnPointDescription.FillWeight = 112.0129!
        resources.ApplyResources(Me.ColumnPointDescription, "ColumnPointDescription")
        Me.ColumnPointDescription.Name = "ColumnPointDescription"
        Me.ColumnPointDescription.ReadOnly = True
        Me.ColumnPointDescription.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnXY
        '
        Me.ColumnXY.FillWeight = 97.10171!
        resources.ApplyResources(Me.ColumnXY, "ColumnXY")
        Me.ColumnXY.Name = "ColumnXY"
        Me.ColumnXY.ReadOnly = True
        Me.ColumnXY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnLat
        '
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnLat.DefaultCellStyle = DataGridViewCellStyle8
        Me.ColumnLat.FillWeight = 100.0485!
        resources.ApplyResources(Me.ColumnLat, "ColumnLat")
        Me.ColumnLat.Name = "ColumnLat"
        Me.ColumnLat.ReadOnly = True
        Me.ColumnLat.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnLat.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDept
        '
        DataGridViewCellStyle11.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDept.DefaultCellStyle = DataGridViewCellStyle11
        Me.ColumnDept.FillWeight = 100.2981!
        resources.ApplyResources(Me.ColumnDept, "ColumnDept")
        Me.ColumnDept.Name = "ColumnDept"
        Me.ColumnDept.ReadOnly = True
        Me.ColumnDept.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnAzimuth
        '
        DataGridViewCellStyle12.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnAzimuth.DefaultCellStyle = DataGridViewCellStyle12
        Me.ColumnAzimuth.FillWeight = 100.5605!
        resources.ApplyResources(Me.ColumnAzimuth, "ColumnAzimuth")
        Me.ColumnAzimuth.Name = "ColumnAzimuth"
        Me.ColumnAzimuth.ReadOnly = True
        Me.ColumnAzimuth.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnTurnedAngle
        '
        Me.ColumnTurnedAngle.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnTurnedAngle, "ColumnTurnedAngle")
        Me.ColumnTurnedAngle.Name = "ColumnTurnedAngle"
        Me.ColumnTurnedAngle.ReadOnly = True
        Me.ColumnTurnedAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDeltaX
        '
        DataGridViewCellStyle9.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDeltaX.DefaultCellStyle = DataGridViewCellStyle9
        Me.ColumnDeltaX.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnDeltaX, "ColumnDeltaX")
        Me.ColumnDeltaX.Name = "ColumnDeltaX"
        Me.ColumnDeltaX.ReadOnly = True
        Me.ColumnDeltaX.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDeltaY
        '
        DataGridViewCellStyle13.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDeltaY.DefaultCellStyle = DataGridViewCellStyle13
        Me.ColumnDeltaY.FillWeight = 100.8362!
        resources.ApplyResources(Me.ColumnDeltaY, "ColumnDeltaY")
        Me.ColumnDeltaY.Name = "ColumnDeltaY"
        Me.ColumnDeltaY.ReadOnly = True
        Me.ColumnDeltaY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDeltaDirection
        '
        DataGridViewCellStyle14.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDeltaDirection.DefaultCellStyle = DataGridViewCellStyle14
        Me.ColumnDeltaDirection.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnDeltaDirection, "ColumnDeltaDirection")
        Me.ColumnDeltaDirection.Name = "ColumnDeltaDirection"
        Me.ColumnDeltaDirection.ReadOnly = True
        Me.ColumnDeltaDirection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDistance
        '
        DataGridViewCellStyle15.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDistance.DefaultCellStyle = DataGridViewCellStyle15
        Me.ColumnDistance.FillWeight = 101.126!
        resources.ApplyResources(Me.ColumnDistance, "ColumnDistance")
        Me.ColumnDistance.Name = "ColumnDistance"
        Me.ColumnDistance.ReadOnly = True
        Me.ColumnDistance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnDeltaInteriorAngle
        '
        DataGridViewCellStyle16.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleRight
        Me.ColumnDeltaInteriorAngle.DefaultCellStyle = DataGridViewCellStyle16
        Me.ColumnDeltaInteriorAngle.FillWeight = 101.4308!
        resources.ApplyResources(Me.ColumnDeltaInteriorAngle, "ColumnDeltaInteriorAngle")
        Me.ColumnDeltaInteriorAngle.Name = "ColumnDeltaInteriorAngle"
        Me.ColumnDeltaInteriorAngle.ReadOnly = True
        Me.ColumnDeltaInteriorAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnOrgXY
        '
        Me.ColumnOrgXY.FillWeight = 101.8388!
        resources.ApplyResources(Me.ColumnOrgXY, "ColumnOrgXY")
        Me.ColumnOrgXY.Name = "ColumnOrgXY"
        Me.ColumnOrgXY.ReadOnly = True
        Me.ColumnOrgXY.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnOrgDirection
        '
        Me.ColumnOrgDirection.FillWeight = 96.88396!
        resources.ApplyResources(Me.ColumnOrgDirection, "ColumnOrgDirection")
        Me.ColumnOrgDirection.Name = "ColumnOrgDirection"
        Me.ColumnOrgDirection.ReadOnly = True
        Me.ColumnOrgDirection.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnOrgDistance
        '
        Me.ColumnOrgDistance.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnOrgDistance, "ColumnOrgDistance")
        Me.ColumnOrgDistance.Name = "ColumnOrgDistance"
        Me.ColumnOrgDistance.ReadOnly = True
        Me.ColumnOrgDistance.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnAngle
        '
        Me.ColumnAngle.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnAngle, "ColumnAngle")
        Me.ColumnAngle.Name = "ColumnAngle"
        Me.ColumnAngle.ReadOnly = True
        Me.ColumnAngle.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnFlip
        '
        Me.ColumnFlip.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnFlip, "ColumnFlip")
        Me.ColumnFlip.Name = "ColumnFlip"
        Me.ColumnFlip.ReadOnly = True
        Me.ColumnFlip.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnRadius
        '
        Me.ColumnRadius.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnRadius, "ColumnRadius")
        Me.ColumnRadius.Name = "ColumnRadius"
        Me.ColumnRadius.ReadOnly = True
        Me.ColumnRadius.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        Me.ColumnRadius.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'ColumnOrgSide
        '
        Me.ColumnOrgSide.FillWeight = 95.16833!
        resources.ApplyResources(Me.ColumnOrgSide, "ColumnOrgSide")
        Me.ColumnOrgSide.Name = "ColumnOrgSide"
        Me.ColumnOrgSide.ReadOnly = True
        Me.ColumnOrgSide.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'BalancePage
        '
        resources.ApplyResources(Me, "$this")
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.TraverseGrid)
        Me.Controls.Add(Me.TraverseToolStrip)
        Me.Controls.Add(Me.CheckBoxAngularBalance)
        Me.Controls.Add(Me.BalanceDropDown)
        Me.Controls.Add(Me.ClosureLabel)
        Me.Name = "BalancePage"
        Me.TraverseToolStrip.ResumeLayout(False)
        Me.TraverseToolStrip.PerformLayout()
        CType(Me.TraverseGrid, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents ClosureLabel As System.Windows.Forms.Label
    Friend WithEvents BalanceDropDown As System.Windows.Forms.ComboBox
    Friend WithEvents CheckBoxAngularBalance As System.Windows.Forms.CheckBox
    Friend WithEvents TraverseToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents NewButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents OpenButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents CreateFromPolyline As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SaveButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents SaveAsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RefreshButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents TraverseGrid As BelretecCOGOPalette.NumberedDataGrid
    Friend WithEvents HelpButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddPolylineButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents AddCogoPointsButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ColumnSide As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnControl As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnBearing As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDistanceFormated As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLength As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Point As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnPointDescription As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnXY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnLat As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDept As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAzimuth As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnTurnedAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDeltaX As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDeltaY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDeltaDirection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnDeltaInteriorAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOrgXY As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOrgDirection As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOrgDistance As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnAngle As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnFlip As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnRadius As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents ColumnOrgSide As System.Windows.Forms.DataGridViewTextBoxColumn

End Class
