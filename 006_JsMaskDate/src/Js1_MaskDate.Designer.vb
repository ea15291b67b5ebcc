Partial Class Js1_MaskDate

    Private Sub InitializeComponent()

        Me.SuspendLayout()
        'Js1_MaskDate
        Me.ResumeLayout(False)

    End Sub

End Class
