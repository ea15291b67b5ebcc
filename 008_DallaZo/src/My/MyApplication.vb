Namespace My
  ' The start: Form_Update is the main form; the single argument "new" opens Form_UpdateNew instead.
  Partial Friend Class MyApplication
    Protected Overrides Sub OnCreateMainForm()
      If CommandLineArgs.Count = 1 AndAlso CommandLineArgs(0) = "new" Then MainForm = New Form_UpdateNew Else MainForm = New Form_Update
    End Sub
  End Class
End Namespace
