''' <summary>
''' Drives a printer and card reader through functions imported from a native library, with one
''' button per operation. The Load handler fills the port, baud and protocol lists, and the open
''' button turns their selected indexes into InitPrinter arguments and shows its result code as
''' text. The print buttons queue text, a bitmap and raw byte commands with SaveSpool, BmpSaveSpool
''' and ControlCommand, then send them with PrintSpool(True). None of them opens the port, so
''' InitPrinter is reached only through the open button. Other buttons start or cancel a card read,
''' close the port, or close the form.
''' </summary>
Public Class Form1

    Public Sub New()
        MyBase.New()

        '이 호출은 Windows Form 디자이너에 필요합니다.
        InitializeComponent()

        '여기에 초기화 코드를 추가하십시오.
        m_MsgWnd = New MsgWnd()
    End Sub

    ' Receives the driver's messages while the form lives.
    Private m_MsgWnd As MsgWnd

    ''' <summary>
    ''' Return codes 1 and -1 through -5 are turned into text in Button1_Click; any other value
    ''' leaves the status box at its initial value.
    ''' </summary>
    Public Declare Function InitPrinter Lib "Porti_IrDA.dll" (ByVal sPortName As String, ByVal BaudRate As Integer, ByVal Protocol As Boolean) As Integer
    ''' <summary>
    ''' Cmd carries raw bytes and Length says how many to pass; every caller here passes a literal
    ''' count written by hand.
    ''' </summary>
    Public Declare Function ControlCommand Lib "Porti_IrDA.dll" (ByVal Cmd() As Byte, ByVal Length As Integer) As Integer
    ''' <summary>
    ''' FontValue and Emphasis are given per call, so each spooled line carries its own size and
    ''' emphasis; callers here use FontValues 0, 1 and 3.
    ''' </summary>
    Public Declare Function SaveSpool Lib "Porti_IrDA.dll" (ByVal strData As String, ByVal FontValue As Integer, ByVal Emphasis As Boolean) As Integer
    ''' <summary>
    ''' Every caller passes True for Delete_Spool; only Button10_Click reads the return, treating a
    ''' value above zero as success.
    ''' </summary>
    Public Declare Function PrintSpool Lib "Porti_IrDA.dll" (ByVal Delete_Spool As Boolean) As Integer
    Public Declare Sub CardRead Lib "Porti_IrDA.dll" (ByVal Track2 As Boolean)
    Public Declare Sub CardCancel Lib "Porti_IrDA.dll" ()
    ''' <summary>
    ''' Returns a Boolean rather than a numeric code; Button1_Click ignores it and Button8_Click
    ''' reports it.
    ''' </summary>
    Public Declare Function ClosePrinter Lib "Porti_IrDA.dll" () As Boolean
    ''' <summary>
    ''' Used only by Button7_Click, which places the bitmap at position 0,0.
    ''' </summary>
    Public Declare Function BmpSaveSpool Lib "Porti_IrDA.dll" (ByVal sBmpFilePath As String, ByVal iXPosition As Integer, ByVal iYPosition As Integer) As Integer

    ''' <summary>
    ''' Entry point: runs the message loop until Form1 closes, which Button9_Click can trigger.
    ''' </summary>
    Public Shared Sub Main()
        Application.Run(New Form1())
    End Sub

    ''' <summary>
    ''' Fills the lists whose indexes Button1_Click maps to driver arguments, so the item order here
    ''' must match the Select Case tables there.
    ''' </summary>
    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim index As Integer
        ' Items read COM1 to COM10 without a colon; Button1_Click adds the colon when it builds
        ' the port name.
        For index = 1 To 10
            Me.m_cboCtrlSetPort.Items.Add("COM" & index)
        Next index

        Me.m_cboCtrlBaud.Items.Add("9600 BPS")
        Me.m_cboCtrlBaud.Items.Add("19200 BPS")
        Me.m_cboCtrlBaud.Items.Add("38400 BPS")
        Me.m_cboCtrlBaud.Items.Add("57600 BPS")
        ' Open before a choice is made uses COM1 at 9600.
        Me.m_cboCtrlSetPort.SelectedIndex = 0
        Me.m_cboCtrlBaud.SelectedIndex = 0
        ' The protocol list gets no SelectedIndex, so it stays at -1 until the user picks an
        ' entry.
        Me.m_cboCtrlProtocol.Items.Add("USE")
        Me.m_cboCtrlProtocol.Items.Add("NOT USE")
    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        Dim iBaud As Integer
        Dim InitPrinterValue As Integer
        Dim bProtocol As Boolean

        ' Closing first, with the result ignored, lets a repeat click reopen with new settings
        ' instead of getting the -1 "Already opened" code.
        ClosePrinter()
        Dim showmessage As String = ""

        Dim szPort As String = ""
        ' Index i maps to "COM" followed by i + 1 and a colon, e.g. index 2 gives "COM3:"; an
        ' index outside 0 to 9 leaves szPort empty.
        Select Case Me.m_cboCtrlSetPort.SelectedIndex
            Case 0
                szPort = "COM1:"
            Case 1
                szPort = "COM2:"
            Case 2
                szPort = "COM3:"
            Case 3
                szPort = "COM4:"
            Case 4
                szPort = "COM5:"
            Case 5
                szPort = "COM6:"
            Case 6
                szPort = "COM7:"
            Case 7
                szPort = "COM8:"
            Case 8
                szPort = "COM9:"
            Case 9
                szPort = "COM10:"
        End Select

        ' Index 1 gives 19200; if no case matches, iBaud keeps its default of 0.
        Select Case Me.m_cboCtrlBaud.SelectedIndex
            Case 0
                iBaud = 9600
            Case 1
                iBaud = 19200
            Case 2
                iBaud = 38400
            Case 3
                iBaud = 57600
            Case 4
                iBaud = 115200
        End Select
        ' Entry 0 "USE" sends True and entry 1 "NOT USE" sends False; with no choice, index -1
        ' matches neither case and bProtocol stays False.
        Select Case Me.m_cboCtrlProtocol.SelectedIndex
            Case 0
                bProtocol = True
            Case 1
                bProtocol = False
        End Select

        InitPrinterValue = InitPrinter(szPort, iBaud, bProtocol)
        ' Any other code leaves showmessage at its initial value.
        Select Case InitPrinterValue
            Case 1
                showmessage = "Success"
            Case -1
                showmessage = "Already opened"
            Case -2
                showmessage = "Unable to open the port"
            Case -3
                showmessage = "Unable to configure the serial port"
            Case -4
                showmessage = "Unable to set the timeout parameters"
            Case -5
                showmessage = "No response from printer"
        End Select
        Me.TextBox1.Text = showmessage
    End Sub

    ''' <summary>
    ''' Starts a card read with Track2 False; Button3 does the same with True, and Button5 cancels.
    ''' </summary>
    Private Sub Button2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button2.Click
        CardRead(False)
    End Sub

    Private Sub Button3_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button3.Click
        CardRead(True)
    End Sub

    ''' <summary>
    ''' cmd(3) has four elements, but only the first three are set and the count 3 is passed;
    ''' PrintSpool(True) then sends the spool.
    ''' </summary>
    Private Sub Button4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button4.Click
        Dim cmd(3) As Byte
        cmd(0) = &H1B
        cmd(1) = &H4D
        cmd(2) = &H45

        ControlCommand(cmd, 3)
        PrintSpool(True)
    End Sub

    Private Sub Button5_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button5.Click
        CardCancel()
    End Sub

    ''' <summary>
    ''' Prints eight sample barcodes in one batch: three setting commands go out before any barcode,
    ''' then each symbology gets a caption through SaveSpool, its barcode bytes through
    ''' ControlCommand, and the shared linefeed array.
    ''' </summary>
    Private Sub Button6_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button6.Click
        Dim BarcodeHeight(2) As Byte

        '바코드 높이변경
        BarcodeHeight(0) = &H1D
        BarcodeHeight(1) = &H68
        BarcodeHeight(2) = &H50
        ControlCommand(BarcodeHeight, 3)

        '바코드 두께변경
        Dim BarcodeWidth(2) As Byte
        BarcodeWidth(0) = &H1D
        BarcodeWidth(1) = &H77
        BarcodeWidth(2) = &H2
        ControlCommand(BarcodeWidth, 3)

        'HRI 문자 위치 설정
        Dim InitHrimark(2) As Byte
        InitHrimark(0) = &H1D
        InitHrimark(1) = &H48
        InitHrimark(2) = &H1
        ControlCommand(InitHrimark, 3)

        ' Reused after every barcode as a one-byte command.
        Dim linefeed(0) As Byte
        linefeed(0) = &HC

        'UPC-A
        SaveSpool("UPC-A" & ControlChars.Lf, 0, False)
        ' Dim Bar1(15) creates 16 elements, indexes 0 to 15, all of them set, matching the count
        ' 16 passed below.
        Dim Bar1(15) As Byte
        Bar1(0) = &H1D
        Bar1(1) = &H6B
        Bar1(2) = &H41
        Bar1(3) = &HC
        Bar1(4) = &H31
        Bar1(5) = &H32
        Bar1(6) = &H33
        Bar1(7) = &H34
        Bar1(8) = &H35
        Bar1(9) = &H36
        Bar1(10) = &H37
        Bar1(11) = &H38
        Bar1(12) = &H39
        Bar1(13) = &H31
        Bar1(14) = &H32
        Bar1(15) = &H33
        ControlCommand(Bar1, 16)
        ControlCommand(linefeed, 1)

        'UPC-E
        SaveSpool("UPC-E" & ControlChars.Lf, 0, False)
        Dim Bar2(14) As Byte
        Bar2(0) = &H1D
        Bar2(1) = &H6B
        Bar2(2) = &H42
        Bar2(3) = &HB
        Bar2(4) = &H30
        Bar2(5) = &H32
        Bar2(6) = &H33
        Bar2(7) = &H34
        Bar2(8) = &H35
        Bar2(9) = &H36
        Bar2(10) = &H37
        Bar2(11) = &H38
        Bar2(12) = &H39
        Bar2(13) = &H31
        Bar2(14) = &H30
        ControlCommand(Bar2, 15)
        ControlCommand(linefeed, 1)

        'EAN13
        SaveSpool("EAN13" & ControlChars.Lf, 0, False)
        Dim Bar3(15) As Byte
        Bar3(0) = &H1D
        Bar3(1) = &H6B
        Bar3(2) = &H43
        Bar3(3) = &HC
        Bar3(4) = &H31
        Bar3(5) = &H32
        Bar3(6) = &H33
        Bar3(7) = &H34
        Bar3(8) = &H35
        Bar3(9) = &H36
        Bar3(10) = &H37
        Bar3(11) = &H38
        Bar3(12) = &H39
        Bar3(13) = &H31
        Bar3(14) = &H32
        Bar3(15) = &H32
        ControlCommand(Bar3, 16)
        ControlCommand(linefeed, 1)

        'EAN8
        SaveSpool("EAN8" & ControlChars.Lf, 0, False)
        ' Bar4(11) holds 12 bytes and 12 are passed; because each count is written by hand,
        ' resizing a block means changing its ControlCommand count too.
        Dim Bar4(11) As Byte
        Bar4(0) = &H1D
        Bar4(1) = &H6B
        Bar4(2) = &H44
        Bar4(3) = &H8
        Bar4(4) = &H31
        Bar4(5) = &H32
        Bar4(6) = &H33
        Bar4(7) = &H34
        Bar4(8) = &H35
        Bar4(9) = &H36
        Bar4(10) = &H37
        Bar4(11) = &H38
        ControlCommand(Bar4, 12)
        ControlCommand(linefeed, 1)

        'code39
        SaveSpool("code39" & ControlChars.Lf, 0, False)
        Dim Bar5(14) As Byte
        Bar5(0) = &H1D
        Bar5(1) = &H6B
        Bar5(2) = &H45
        Bar5(3) = &HB
        Bar5(4) = &H31
        Bar5(5) = &H32
        Bar5(6) = &H33
        Bar5(7) = &H34
        Bar5(8) = &H35
        Bar5(9) = &H36
        Bar5(10) = &H37
        Bar5(11) = &H38
        Bar5(12) = &H39
        Bar5(13) = &H41
        Bar5(14) = &H5A
        ControlCommand(Bar5, 15)
        ControlCommand(linefeed, 1)

        'ITF
        SaveSpool("ITF" & ControlChars.Lf, 0, False)
        Dim Bar6(9) As Byte
        Bar6(0) = &H1D
        Bar6(1) = &H6B
        Bar6(2) = &H46
        Bar6(3) = &H6
        Bar6(4) = &H31
        Bar6(5) = &H32
        Bar6(6) = &H33
        Bar6(7) = &H34
        Bar6(8) = &H35
        Bar6(9) = &H36
        ControlCommand(Bar6, 10)
        ControlCommand(linefeed, 1)

        'codabar
        SaveSpool("codabar" & ControlChars.Lf, 0, False)
        Dim Bar7(15) As Byte
        Bar7(0) = &H1D
        Bar7(1) = &H6B
        Bar7(2) = &H47
        Bar7(3) = &HB
        Bar7(4) = &H31
        Bar7(5) = &H32
        Bar7(6) = &H33
        Bar7(7) = &H34
        Bar7(8) = &H35
        Bar7(9) = &H36
        Bar7(10) = &H37
        Bar7(11) = &H38
        Bar7(12) = &H39
        Bar7(13) = &H41
        Bar7(14) = &H44
        ControlCommand(Bar7, 15)
        ControlCommand(linefeed, 1)

        'code93
        SaveSpool("code93" & ControlChars.Lf, 0, False)
        Dim Bar8(14) As Byte
        Bar8(0) = &H1D
        Bar8(1) = &H6B
        Bar8(2) = &H48
        Bar8(3) = &HB
        Bar8(4) = &H31
        Bar8(5) = &H32
        Bar8(6) = &H33
        Bar8(7) = &H34
        Bar8(8) = &H35
        Bar8(9) = &H36
        Bar8(10) = &H37
        Bar8(11) = &H38
        Bar8(12) = &H39
        Bar8(13) = &H21
        Bar8(14) = &H7D
        ControlCommand(Bar8, 15)
        ControlCommand(linefeed, 1)
        ' A single PrintSpool(True) runs after all eight blocks rather than once per barcode.
        PrintSpool(True)
    End Sub

    ''' <summary>
    ''' Prints a bitmap through the steps named Init, PageMode, PrintArea and ClearArea, then
    ''' BmpSaveSpool and PrintPage, in that order; PrintSpool(True) sends the result.
    ''' </summary>
    Private Sub Button7_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button7.Click
        Dim Init(2) As Byte
        Init(0) = &H1B
        Init(1) = &H40
        ControlCommand(Init, 2)

        Dim PageMode(2) As Byte
        PageMode(0) = &H1B
        PageMode(1) = &H4C
        ControlCommand(PageMode, 2)

        ' PrintArea(10) has 11 elements; indexes 0 to 9 are set and the count 10 is passed, so
        ' index 10 stays zero and falls outside that count.
        Dim PrintArea(10) As Byte
        PrintArea(0) = &H1B
        PrintArea(1) = &H57
        PrintArea(2) = &H0
        PrintArea(3) = &H0
        PrintArea(4) = &H0
        PrintArea(5) = &H0
        PrintArea(6) = &H80
        PrintArea(7) = &H1
        PrintArea(8) = &HA7
        PrintArea(9) = &H0

        ControlCommand(PrintArea, 10)

        Dim ClearArea(1) As Byte
        ClearArea(0) = &H18
        ControlCommand(ClearArea, 1)

        ' The path starts with a backslash, so it is rooted rather than relative to the working
        ' folder; the return value is ignored.
        BmpSaveSpool("\veltenex.bmp", 0, 0)

        Dim PrintPage(1) As Byte
        PrintPage(0) = &HC
        ControlCommand(PrintPage, 1)
        PrintSpool(True)

    End Sub

    ''' <summary>
    ''' Builds a sales-slip receipt line by line with SaveSpool, then sends it with PrintSpool(True)
    ''' and reports the outcome in a message box.
    ''' </summary>
    Private Sub Button10_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button10.Click
        Dim ReturnSaveSpool As Integer

        ' Sent first, ahead of every spooled line of the slip.
        Dim chCmd(2) As Byte
        chCmd(0) = &H1B
        chCmd(1) = &H20
        chCmd(2) = &H0
        ControlCommand(chCmd, 3)

        'char space
        ReturnSaveSpool = SaveSpool(ControlChars.Lf & ControlChars.Lf & ControlChars.Lf, 0, False)

        'double size
        ReturnSaveSpool = SaveSpool("   SALES SLIP" & ControlChars.Lf, 3, True)
        ' Separators are 32 characters wide, and rows such as CARD NO. pad label and value to that
        ' same width; the FontValue 3 title and FontValue 1 card heading use their own spacing.
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)
        ' This is the only line that passes Emphasis True at FontValue 0.
        ReturnSaveSpool = SaveSpool("MERCHANT NAME      Veltenex Coffee" & ControlChars.Lf, 0, True)
        ReturnSaveSpool = SaveSpool("MASTER                JOHN SMITH" & ControlChars.Lf, 0, False)
        ' The Lf characters inside one call put the multi-line address into a single spool entry.
        ReturnSaveSpool = SaveSpool("ADDRESS" & ControlChars.Lf & " #100, Example Building 123,   " & ControlChars.Lf _
         & "  Main Street, Springfield" & ControlChars.Lf _
         & "  Country" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("HELP DESK       (+00-0)0123-4567" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("         VELTENEX CARD" & ControlChars.Lf, 1, False)
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("CARD NO.             123-456-789" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("EXPIRY                2012/12/10" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("DATE                  2008/05/15" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("TRANS CLASS             [Credit]" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("TERMINAL ID.           123456789" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("APPROVAL NO.           987654321" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("AMOUNT                   500.00$" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("SIGNATURE:" & ControlChars.Lf, 0, False)
        ReturnSaveSpool = SaveSpool("--------------------------------" & ControlChars.Lf, 0, False)

        Dim Print_Size As Integer

        ' PrintSpool's return decides success; a result of 0 or below shows Failure.
        Print_Size = PrintSpool(True)
        If Print_Size > 0 Then
            ' Every SaveSpool call reassigns ReturnSaveSpool, so the number shown is the return of
            ' the last call, the closing separator, not a total.
            MessageBox.Show("Send" & ReturnSaveSpool.ToString() & "Byte")
        Else
            MessageBox.Show("Failure")
        End If

    End Sub

    ''' <summary>
    ''' Shows the Boolean from ClosePrinter; unlike Button1_Click, this handler uses the result.
    ''' </summary>
    Private Sub Button8_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button8.Click
        Dim TmpClose As Boolean

        Dim openmessage As String = ""

        TmpClose = ClosePrinter()
        If TmpClose = True Then
            openmessage = "Close success"
        Else
            openmessage = "Close failure"
        End If
        Me.TextBox1.Text = openmessage
    End Sub


    ''' <summary>
    ''' Closing the form started by Main ends its Application.Run loop.
    ''' </summary>
    Private Sub Button9_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button9.Click
        Close()
    End Sub
End Class
