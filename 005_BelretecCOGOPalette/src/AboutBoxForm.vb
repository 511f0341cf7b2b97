Imports System.Reflection

''' <summary>
''' The about box of the ShowProdPackAboutBox command: the assembly's title and version.
''' </summary>
Public Class AboutBoxForm

    Private Sub AboutBoxForm_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim asm As Assembly = GetType(AboutBoxForm).Assembly
        Dim title As AssemblyTitleAttribute = asm.GetCustomAttribute(Of AssemblyTitleAttribute)()
        Dim sTitle As String = If(title Is Nothing, asm.GetName().Name, title.Title)
        Me.Text = "About " & sTitle
        LabelProductName.Text = sTitle
        LabelVersion.Text = "Version " & asm.GetName().Version.ToString()
    End Sub

End Class
