' Drives Form1 as a user would: its forms share one display, so the tests run one at a time.
<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

Friend Module FormDriver

    Function ShowForm1() As Form1
        Dim form As New Form1()
        form.Show()
        Return form
    End Function

    Sub Click(form As Form, buttonText As String)
        form.Controls.OfType(Of Button)().Single(Function(button) button.Text = buttonText).PerformClick()
    End Sub

End Module
