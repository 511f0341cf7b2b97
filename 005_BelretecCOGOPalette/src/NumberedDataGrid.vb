Imports System.Runtime.InteropServices

Public Class NumberedDataGrid

    ''' <summary>
    ''' Square up the 'Return' key with the 'Tab'
    ''' </summary>
    ''' <param name="keyData"></param>
    ''' <returns></returns>
    Protected Overrides Function ProcessDialogKey(ByVal keyData As Keys) As Boolean
        ' Masking with KeyCode catches Enter under any modifier, and the full keyData is passed on
        ' so Shift+Enter still moves backward the way Shift+Tab does.
        Select Case (keyData And Keys.KeyCode)
            Case Keys.Enter
                Return ProcessTabKey(keyData)
            Case Else
                Return MyBase.ProcessDialogKey(keyData)
        End Select
    End Function

    ''' <summary>
    ''' Square up the 'Return' key with the 'Tab'
    ''' </summary>
    ''' <param name="e"></param>
    ''' <returns></returns>
    Protected Overrides Function ProcessDataGridViewKey(ByVal e As KeyEventArgs) As Boolean
        ' Enter also arrives here while the grid has focus outside an edit, so both hooks are
        ' needed for Enter to behave like Tab everywhere.
        If e.KeyCode = Keys.Enter Then
            Return ProcessTabKey(e.KeyData)
        End If
        Return MyBase.ProcessDataGridViewKey(e)
    End Function

    ''' <summary>
    ''' Mono raises no RowsAdded for the grid's new row, and its new row reads back Nothing: raise it
    ''' when such a row is entered, so the row gets its default side type as under .NET.
    ''' </summary>
    Protected Overrides Sub OnRowEnter(ByVal e As DataGridViewCellEventArgs)
        If Rows(e.RowIndex).Cells(0).Value Is Nothing Then OnRowsAdded(New DataGridViewRowsAddedEventArgs(e.RowIndex, 1))
        MyBase.OnRowEnter(e)
    End Sub

    ''' <summary>
    ''' Mono neither keeps the dirty state of the current cell nor raises
    ''' CurrentCellDirtyStateChanged: keep and raise them here as .NET does.
    ''' </summary>
    Private bCellDirty As Boolean
    Public Overrides Sub NotifyCurrentCellDirty(ByVal dirty As Boolean)
        MyBase.NotifyCurrentCellDirty(dirty)
        Dim bRaise As Boolean = bCellDirty <> dirty AndAlso MyBase.IsCurrentCellDirty <> dirty
        bCellDirty = dirty
        If bRaise Then OnCurrentCellDirtyStateChanged(EventArgs.Empty)
    End Sub
    ''' <summary>
    ''' Mono's editing controls give no dirty notice when the user types or picks in them, as
    ''' .NET's do: give it on their TextChanged (a combo box's SelectedIndexChanged) once the
    ''' control is set up for the cell.
    ''' </summary>
    Private bEditingShown As Boolean
    Protected Overrides Sub OnCellBeginEdit(ByVal e As DataGridViewCellCancelEventArgs)
        bEditingShown = False
        MyBase.OnCellBeginEdit(e)
    End Sub
    Protected Overrides Sub OnEditingControlShowing(ByVal e As DataGridViewEditingControlShowingEventArgs)
        MyBase.OnEditingControlShowing(e)
        RemoveHandler e.Control.TextChanged, AddressOf EditingControl_Changed
        AddHandler e.Control.TextChanged, AddressOf EditingControl_Changed
        Dim combo As ComboBox = TryCast(e.Control, ComboBox)
        If combo IsNot Nothing Then
            RemoveHandler combo.SelectedIndexChanged, AddressOf EditingControl_Changed
            AddHandler combo.SelectedIndexChanged, AddressOf EditingControl_Changed
        End If
        bEditingShown = True
    End Sub
    Private Sub EditingControl_Changed(ByVal sender As Object, ByVal e As EventArgs)
        If bEditingShown AndAlso IsCurrentCellInEditMode Then NotifyCurrentCellDirty(True)
    End Sub
    Public Shadows ReadOnly Property IsCurrentCellDirty() As Boolean
        Get
            Return bCellDirty OrElse MyBase.IsCurrentCellDirty
        End Get
    End Property
    ''' <summary>
    ''' Mono changes a check box cell at the click without the dirty notice .NET gives then:
    ''' give it, so the page handles the click as under .NET.
    ''' </summary>
    Protected Overrides Sub OnCellContentClick(ByVal e As DataGridViewCellEventArgs)
        MyBase.OnCellContentClick(e)
        If bCellDirty OrElse CurrentCell Is Nothing OrElse Not TypeOf CurrentCell Is DataGridViewCheckBoxCell Then Return
        If CurrentCell.RowIndex <> e.RowIndex OrElse CurrentCell.ColumnIndex <> e.ColumnIndex Then Return
        NotifyCurrentCellDirty(True)
        NotifyCurrentCellDirty(False)
    End Sub

    ''' <summary>
    ''' Mono also raises CellValidated before it commits the edited value: hold it back until the
    ''' edit has ended, when .NET has the value committed.
    ''' </summary>
    Private heldValidated As DataGridViewCellEventArgs
    Protected Overrides Sub OnCellValidated(ByVal e As DataGridViewCellEventArgs)
        If IsCurrentCellInEditMode Then
            heldValidated = e
        Else
            MyBase.OnCellValidated(e)
        End If
    End Sub
    ''' <summary>
    ''' Mono makes the new row a row of its own only after its first edit, when the page has set up
    ''' the row for the type it read back as Nothing: announce the row again when the user has
    ''' added it (e.Row is then the next new row).
    ''' </summary>
    Protected Overrides Sub OnUserAddedRow(ByVal e As DataGridViewRowEventArgs)
        MyBase.OnUserAddedRow(e)
        If e.Row.Index > 0 Then OnRowsAdded(New DataGridViewRowsAddedEventArgs(e.Row.Index - 1, 1))
    End Sub
    ''' <summary>
    ''' Mono takes out and puts back its new row while it binds the grid, and raises RowsRemoved
    ''' for it: no row of the user's is gone then, so the event is not passed on.
    ''' </summary>
    Protected Overrides Sub OnRowsRemoved(ByVal e As DataGridViewRowsRemovedEventArgs)
        If AllowUserToAddRows AndAlso NewRowIndex < 0 Then Return
        MyBase.OnRowsRemoved(e)
    End Sub
    Protected Overrides Sub OnCellEndEdit(ByVal e As DataGridViewCellEventArgs)
        bCellDirty = False
        MyBase.OnCellEndEdit(e)
        Dim held As DataGridViewCellEventArgs = heldValidated
        heldValidated = Nothing
        If held IsNot Nothing Then MyBase.OnCellValidated(held)
    End Sub

    ''' <summary>
    ''' Add numbers to the row header 
    ''' </summary>
    ''' <param name="e"></param>
    Protected Overrides Sub OnRowPostPaint(ByVal e As System.Windows.Forms.DataGridViewRowPostPaintEventArgs)

        'Get the row index then convert to string
        Dim strRowNumber As String = (e.RowIndex() + 1).ToString()

        'Get string size
        Dim size As SizeF = e.Graphics.MeasureString(strRowNumber, Me.Font)

        'If the row header is not wide enough to fit the row index then expand it.
        If (Me.RowHeadersWidth < CType((size.Width + 20), Int32)) Then
            Me.RowHeadersWidth = CType((size.Width + 20), Int32)
        End If

        'Get the default text brush values.
        Dim b As Brush = SystemBrushes.ControlText

        'Draw the text
        e.Graphics.DrawString(strRowNumber, Me.Font, b, _
                             (e.RowBounds.Location.X + 15), _
                             (e.RowBounds.Location.Y + ((e.RowBounds.Height - size.Height) / 2)))

        ' The base call runs after drawing, so anything attached to RowPostPaint paints over the
        ' number.
        MyBase.OnRowPostPaint(e)
    End Sub


End Class
