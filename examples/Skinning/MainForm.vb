' Example: a program's main form skinned by part 010. It creates the skin component with a skin file and the licence
' read from its own resources (Licence.resx), starts it and prints what came back; with --close it closes itself once
' it has printed. The start checks the licence first: without a valid key it stops there, loading no skin and hooking
' no window.
Imports System.ComponentModel
Imports TelsaNex.AquaSkin
Imports TelsaNex.AquaSkin.Licensing

Public Class MainForm
    Inherits Form

    Private ReadOnly components As New Container()
    Private ReadOnly skin As New AquaSkinComponent(IO.Path.Combine(Application.StartupPath, "Aqua.vssf"))
    Private ReadOnly closeWhenShown As Boolean

    Public Shared Sub Main(ByVal args As String())
        Application.Run(New MainForm(Array.IndexOf(args, "--close") >= 0))
    End Sub

    Public Sub New(ByVal closeWhenShown As Boolean)
        Me.closeWhenShown = closeWhenShown
        Text = "Skinned"
        components.Add(skin)
        skin.License = AquaSkinLicense.FromResource(skin, "Skinning.Licence.resources")
        Controls.Add(New Button() With {.Text = "OK", .Location = New Point(10, 10)})
    End Sub

    Protected Overrides Sub OnShown(ByVal e As EventArgs)
        MyBase.OnShown(e)
        Console.WriteLine("Licence read from the resources: {0}", skin.License IsNot Nothing)
        Console.WriteLine("Skin started: {0}", skin.Start())
        If closeWhenShown Then Close()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then components.Dispose()
        MyBase.Dispose(disposing)
    End Sub
End Class
