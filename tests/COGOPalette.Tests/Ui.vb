Imports System.Collections.Concurrent
Imports System.IO
Imports System.Threading
Imports Autodesk.AutoCAD.ApplicationServices

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Runs the plug-in as the host does, on one UI thread with a message loop: a drawing, the plug-in
''' loaded, COGOPalette run once. Dialogs that open meanwhile are answered from a queue.
''' </summary>
Friend NotInheritable Class Ui
    Private Shared owner As Form
    Private Shared ReadOnly gate As New Object()
    Private Shared ReadOnly answers As New ConcurrentQueue(Of String)()
    Public Shared ReadOnly Output As New StringWriter()
    ' Each dialog answered: its caption and text.
    Public Shared ReadOnly Dialogs As New List(Of String)()

    ' Started on first use, not in a Shared Sub New: the UI thread reads these fields.
    Private Shared Sub Start()
        Dim started As New ManualResetEvent(False)
        Dim form As Form = Nothing
        Dim failure As Exception = Nothing
        Dim t As New Thread(Sub()
                                Try
                                    form = New Form()
                                    Dim h As IntPtr = form.Handle
                                    Dim timer As New System.Windows.Forms.Timer With {.Interval = 50}
                                    AddHandler timer.Tick, AddressOf AnswerDialogs
                                    timer.Start()
                                Catch e As Exception
                                    failure = e ' e.g. no display: the tests fail with it instead of waiting
                                End Try
                                started.Set()
                                If failure Is Nothing Then System.Windows.Forms.Application.Run()
                            End Sub)
        t.IsBackground = True
        t.SetApartmentState(ApartmentState.STA)
        t.Start()
        started.WaitOne()
        If failure IsNot Nothing Then Throw New Exception("The UI thread did not start: " & failure.Message, failure)
        owner = form
        Run(Sub()
                HostSession.Out = Output
                HostSession.Open(Nothing)
                HostSession.LoadPlugin(GetType(Commands).Assembly)
                HostSession.Run("COGOPalette")
            End Sub)
    End Sub

    ''' <summary>Runs a on the UI thread; prompts it raises read the given input lines.</summary>
    Public Shared Sub Run(ByVal a As Action, ParamArray input() As String)
        SyncLock gate
            If owner Is Nothing Then Start()
        End SyncLock
        Dim err As Exception = Nothing
        owner.Invoke(Sub()
                         HostSession.StartReading(New StringReader(String.Join(vbLf, input)))
                         Try
                             a()
                         Catch e As Exception
                             err = e
                         End Try
                     End Sub)
        If err IsNot Nothing Then Throw New Exception("On the UI thread: " & err.ToString(), err)
    End Sub

    Public Shared Function Page() As DataGridPage
        Return Commands.m_DataGridPage
    End Function

    ''' <summary>The next dialogs get these answers: a button text (Yes, No, OK) or, for a file dialog, a path.</summary>
    Public Shared Sub Answer(ParamArray texts() As String)
        For Each s As String In texts
            answers.Enqueue(s)
        Next
    End Sub

    Private Shared Sub AnswerDialogs(ByVal sender As Object, ByVal e As EventArgs)
        For Each f As Form In System.Windows.Forms.Application.OpenForms.Cast(Of Form)().ToList()
            If f Is owner OrElse Not f.Modal Then Continue For
            Dialogs.Add(f.Text & ": " & String.Join(" ", Controls(Of Label)(f).Select(Function(x) x.Text)))
            Dim buttons As List(Of Button) = Controls(Of Button)(f)
            Dim box As ComboBox = Controls(Of ComboBox)(f).FirstOrDefault(Function(x) x.DropDownStyle = ComboBoxStyle.DropDown)
            Dim a As String = Nothing
            answers.TryPeek(a)
            If box IsNot Nothing Then
                ' A file dialog takes the next path.
                answers.TryDequeue(a)
                box.Text = a
                a = "Save|Open"
            ElseIf a Is Nothing OrElse a.Contains("/") Then
                a = "OK|Yes"
            Else
                answers.TryDequeue(a)
            End If
            Dim b As Button = buttons.FirstOrDefault(Function(x) a.Split("|"c).Contains(x.Text.Replace("&", "")))
            If b IsNot Nothing Then b.PerformClick() Else f.Close()
        Next
    End Sub

    Private Shared Function Controls(Of T As Control)(ByVal c As Control) As List(Of T)
        Dim found As New List(Of T)
        For Each child As Control In c.Controls
            If TypeOf child Is T Then found.Add(DirectCast(child, T))
            found.AddRange(Controls(Of T)(child))
        Next
        Return found
    End Function
End Class

''' <summary>What a user does in the entry grid: type into cells, as the grid's editing does.</summary>
Friend Module Grid
    ''' <summary>Types text into a cell of the entry grid; the next Type or Leave validates it.</summary>
    Public Sub Type(ByVal row As Integer, ByVal col As Integer, ByVal text As String)
        Dim g As DataGridView = Ui.Page().DataEntryGrid
        g.CurrentCell = g.Rows(row).Cells(col)
        g.BeginEdit(True)
        If g.EditingControl Is Nothing Then Return ' a read-only cell takes no typing
        g.EditingControl.Text = text
        g.EndEdit()
    End Sub

    ''' <summary>Types whole rows: side type, then column=text pairs, e.g. Rows({"Point", "5=0,0"}).</summary>
    Public Sub Rows(ParamArray rowsText()() As String)
        Dim g As DataGridView = Ui.Page().DataEntryGrid
        For Each r As String() In rowsText
            Dim i As Integer = g.NewRowIndex
            Type(i, 0, r(0))
            For Each pair As String In r.Skip(1)
                Dim p() As String = pair.Split(New Char() {"="c}, 2)
                Type(i, CInt(p(0)), p(1))
            Next
        Next
        Leave()
    End Sub

    ''' <summary>Leaves the current cell, so the grid validates it.</summary>
    Public Sub Leave()
        Dim g As DataGridView = Ui.Page().DataEntryGrid
        g.CurrentCell = g.Rows(0).Cells(2)
    End Sub

    Public Function Cell(ByVal row As Integer, ByVal col As Integer) As String
        Return CStr(Ui.Page().DataEntryGrid.Rows(row).Cells(col).Value)
    End Function
End Module

''' <summary>The user's own mouse and keys on the test display (xdotool), while the UI thread goes on.</summary>
Friend Module Mouse
    Public Sub Xdo(ByVal args As String)
        Using p As Process = Process.Start(New ProcessStartInfo("xdotool", args) With {.UseShellExecute = False})
            p.WaitForExit()
        End Using
        Thread.Sleep(400)
    End Sub

    ''' <summary>Moves onto the middle of a control's rectangle (client coordinates) and clicks that button.</summary>
    Public Sub Click(ByVal c As Control, ByVal r As System.Drawing.Rectangle, Optional ByVal button As Integer = 1)
        Dim p As System.Drawing.Point
        Ui.Run(Sub() p = c.PointToScreen(New System.Drawing.Point(r.X + r.Width \ 2, r.Y + r.Height \ 2)))
        Xdo(String.Format("mousemove {0} {1}", p.X, p.Y - 2))
        Xdo(String.Format("mousemove {0} {1} click {2}", p.X, p.Y, button))
    End Sub
End Module
