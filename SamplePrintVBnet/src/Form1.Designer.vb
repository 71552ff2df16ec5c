Partial Class Form1
    Inherits System.Windows.Forms.Form

    'Form은 Dispose를 재정의하여 구성 요소 목록을 정리합니다.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    'Windows Form 디자이너를 사용하려면
    '다음 프로시저를 사용합니다.
    '코드 편집기를 사용하여 수정하지 마십시오.
    Friend WithEvents Button10 As System.Windows.Forms.Button
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents Button9 As System.Windows.Forms.Button
    Friend WithEvents Button8 As System.Windows.Forms.Button
    Friend WithEvents Button7 As System.Windows.Forms.Button
    Friend WithEvents Button6 As System.Windows.Forms.Button
    Friend WithEvents Button5 As System.Windows.Forms.Button
    Friend WithEvents Button4 As System.Windows.Forms.Button
    Friend WithEvents Button3 As System.Windows.Forms.Button
    Friend WithEvents Button2 As System.Windows.Forms.Button
    Friend WithEvents Button1 As System.Windows.Forms.Button
    Friend WithEvents m_cboCtrlProtocol As System.Windows.Forms.ComboBox
    Friend WithEvents m_cboCtrlBaud As System.Windows.Forms.ComboBox
    Friend WithEvents m_cboCtrlSetPort As System.Windows.Forms.ComboBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.Button10 = New System.Windows.Forms.Button
        Me.TextBox1 = New System.Windows.Forms.TextBox
        Me.Button9 = New System.Windows.Forms.Button
        Me.Button8 = New System.Windows.Forms.Button
        Me.Button7 = New System.Windows.Forms.Button
        Me.Button6 = New System.Windows.Forms.Button
        Me.Button5 = New System.Windows.Forms.Button
        Me.Button4 = New System.Windows.Forms.Button
        Me.Button3 = New System.Windows.Forms.Button
        Me.Button2 = New System.Windows.Forms.Button
        Me.Button1 = New System.Windows.Forms.Button
        Me.m_cboCtrlProtocol = New System.Windows.Forms.ComboBox
        Me.m_cboCtrlBaud = New System.Windows.Forms.ComboBox
        Me.m_cboCtrlSetPort = New System.Windows.Forms.ComboBox
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(16, 224)
        Me.Button10.Size = New System.Drawing.Size(184, 23)
        Me.Button10.Text = "Print"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(16, 88)
        Me.TextBox1.Multiline = True
        Me.TextBox1.Size = New System.Drawing.Size(184, 24)
        Me.TextBox1.Text = "TextBox1"
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(112, 256)
        Me.Button9.Size = New System.Drawing.Size(88, 23)
        Me.Button9.Text = "Exit"
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(16, 256)
        Me.Button8.Size = New System.Drawing.Size(88, 23)
        Me.Button8.Text = "Close"
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(112, 192)
        Me.Button7.Size = New System.Drawing.Size(88, 23)
        Me.Button7.Text = "Bitmap"
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(16, 192)
        Me.Button6.Size = New System.Drawing.Size(88, 23)
        Me.Button6.Text = "Barcode"
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(112, 160)
        Me.Button5.Size = New System.Drawing.Size(88, 23)
        Me.Button5.Text = "Cancel"
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(16, 160)
        Me.Button4.Size = New System.Drawing.Size(88, 23)
        Me.Button4.Text = "23 Track"
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(112, 128)
        Me.Button3.Size = New System.Drawing.Size(88, 23)
        Me.Button3.Text = "3 Track"
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(16, 128)
        Me.Button2.Size = New System.Drawing.Size(88, 23)
        Me.Button2.Text = "2 Track"
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(112, 48)
        Me.Button1.Size = New System.Drawing.Size(88, 23)
        Me.Button1.Text = "Open"
        '
        'm_cboCtrlProtocol
        '
        Me.m_cboCtrlProtocol.Location = New System.Drawing.Point(16, 48)
        Me.m_cboCtrlProtocol.Size = New System.Drawing.Size(88, 20)
        '
        'm_cboCtrlBaud
        '
        Me.m_cboCtrlBaud.Location = New System.Drawing.Point(112, 16)
        Me.m_cboCtrlBaud.Size = New System.Drawing.Size(88, 20)
        '
        'm_cboCtrlSetPort
        '
        Me.m_cboCtrlSetPort.Location = New System.Drawing.Point(16, 16)
        Me.m_cboCtrlSetPort.Size = New System.Drawing.Size(88, 20)
        '
        'Form1
        '
        Me.ClientSize = New System.Drawing.Size(210, 296)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.m_cboCtrlProtocol)
        Me.Controls.Add(Me.m_cboCtrlBaud)
        Me.Controls.Add(Me.m_cboCtrlSetPort)
        Me.Menu = Me.MainMenu1
        Me.Text = "Form1"

    End Sub

End Class
