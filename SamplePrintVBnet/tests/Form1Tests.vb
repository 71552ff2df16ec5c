Public Class Form1Tests

    <Fact>
    Public Sub ExitClosesTheFormWhoseListsLoadFilled()
        Dim form = ShowForm1()

        Assert.Equal(Enumerable.Range(1, 10).Select(Function(n) "COM" & n), form.m_cboCtrlSetPort.Items.Cast(Of String)())
        Assert.Equal({"9600 BPS", "19200 BPS", "38400 BPS", "57600 BPS"}, form.m_cboCtrlBaud.Items.Cast(Of String)())
        Assert.Equal({"USE", "NOT USE"}, form.m_cboCtrlProtocol.Items.Cast(Of String)())

        Click(form, "Exit")
        Assert.True(form.IsDisposed)
    End Sub

End Class
