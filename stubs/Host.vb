' Stand-in of the CAD host's program: it opens a drawing as the active document, loads a plug-in,
' initializes its applications and runs its commands typed at a command line.
' Start: mono Host.exe <drawing file> <plug-in dll>
Imports System.Reflection
Imports Autodesk.AutoCAD.Runtime

Public Class Host
    Inherits Form
    Private ReadOnly Applications As New List(Of IExtensionApplication)
    Private ReadOnly Commands As New Dictionary(Of String, MethodInfo)(StringComparer.OrdinalIgnoreCase)
    Private ReadOnly Instances As New Dictionary(Of Type, Object)
    Private ReadOnly Prompt As New Label With {.Dock = DockStyle.Fill, .Text = "Command:"}
    Private ReadOnly CommandLine As New TextBox With {.Name = "CommandLine", .Dock = DockStyle.Bottom}
    Private WithEvents EnterButton As New Button With {.Name = "EnterButton", .Text = "Enter", .Dock = DockStyle.Bottom}

    <STAThread>
    Shared Sub Main(args As String())
        Application.Run(New Host(args(0), args(1)))
    End Sub

    Public Sub New(drawing As String, plugin As String)
        Autodesk.AutoCAD.ApplicationServices.Core.Application.DocumentManager.Open(drawing)
        For Each type In Assembly.LoadFrom(plugin).GetTypes()
            If GetType(IExtensionApplication).IsAssignableFrom(type) Then Applications.Add(Activator.CreateInstance(type))
            For Each method In type.GetMethods()
                Dim command = method.GetCustomAttribute(Of CommandMethodAttribute)()
                If command IsNot Nothing Then Commands(command.GlobalName) = method
            Next
        Next
        Applications.ForEach(Sub(app) app.Initialize())
        Text = "Host - " & IO.Path.GetFileName(drawing)
        Controls.AddRange({Prompt, CommandLine, EnterButton})
        AcceptButton = EnterButton
    End Sub

    ''' <summary>Runs the typed command on the one instance of its class that later runs use too.</summary>
    Private Sub EnterButton_Click(sender As Object, e As EventArgs) Handles EnterButton.Click
        Dim name = CommandLine.Text.Trim()
        Dim method As MethodInfo = Nothing
        CommandLine.Clear()
        If Not Commands.TryGetValue(name, method) Then
            Prompt.Text = "Unknown command """ & name & """."
            Return
        End If
        Prompt.Text = "Command: " & name
        If Not Instances.ContainsKey(method.DeclaringType) Then Instances(method.DeclaringType) = Activator.CreateInstance(method.DeclaringType)
        method.Invoke(Instances(method.DeclaringType), Nothing)
    End Sub

    Protected Overrides Sub OnFormClosed(e As FormClosedEventArgs)
        Applications.ForEach(Sub(app) app.Terminate())
        MyBase.OnFormClosed(e)
    End Sub
End Class
