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

    ''' <summary>
    ''' Clicks the button, reads each message box that the click shows and closes it; returns their texts in order.
    ''' </summary>
    Function MessageBoxesAfterClicking(form As Form, buttonText As String) As List(Of String)
        Dim texts As New List(Of String)
        Using timer As New Timer With {.Interval = 10}
            AddHandler timer.Tick,
                Sub()
                    For Each box In Application.OpenForms.OfType(Of Form)().Where(Function(f) f.GetType().Name = "MessageBoxForm").ToList()
                        texts.Add(CStr(box.GetType().GetField("msgbox_text", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).GetValue(box)))
                        box.Close()
                    Next
                End Sub
            timer.Start()
            Click(form, buttonText)
        End Using
        Return texts
    End Function

End Module
