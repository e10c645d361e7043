' Drives a device over a serial port from a Windows form. The user picks and opens a port, loads
' text files of decimal byte values, and sends them as short ASCII commands. Each write first
' sends an 'A' command with a four-digit address, then for each byte a 'W' command with three
' digits, followed by an 'I' byte. The shared SendData buffer is refilled before every send, and
' Wait_time spaces the commands out while replies flow into TextBox1. A load button must fill its
' DataCode array with the exact line count its write button checks, or that write sends nothing.
Imports System.IO
Imports System.Text

Public Class Form1
    Dim ReadStr As String
    ''' <summary>
    ''' Shared command buffer for every send; each command fills only its first one to five bytes
    ''' and writes just those.
    ''' </summary>
    Dim SendData(8) As Byte
    Dim Data As Byte
    Dim DataSt As String
    Dim Addr As Integer
    Dim AddrSt As String
    Dim WriteData(33) As Byte
    ''' <summary>
    ''' DataCode1 to DataCode3 hold one loaded file line per index, starting at index 1; index 0 is
    ''' not used.
    ''' </summary>
    Dim DataCode1(30) As String
    Dim DataCode2(10) As String
    Dim DataCode3(20) As String
    ''' <summary>
    ''' Each Linecount ends one past the number of lines read, so each write button compares it with
    ''' its expected line count plus one.
    ''' </summary>
    Dim Linecount1 As Integer
    Dim Linecount2 As Integer
    Dim Linecount3 As Integer
    Dim ofd As New OpenFileDialog()
    ' True while a write pauses for DoEvents, so the erase, write and load buttons do nothing then.
    Dim Writing As Boolean

    Private Sub Form1_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' 起動時の処理

        ' シリアルポートを取得してリストに追加
        Call GetSerialPortNames()

        ' Linecount1 and Linecount2 start at 1 and Linecount3 keeps its default of 0, so no file
        ' write runs before its file is loaded.
        Linecount1 = 1
        Linecount2 = 1
    End Sub

    Private Sub GetSerialPortNames()
        ' システムで使用可能なシリアルポートを取得してListBox1に表示

        For Each sp As String In My.Computer.Ports.SerialPortNames
            ListBox1.Items.Add(sp)
        Next

    End Sub

    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click

        ' Any failure, such as no list selection or a port already in use, is caught and shown
        ' instead of stopping the form. The button turns green only once the port is open.
        Try
            SerialPort1.PortName = ListBox1.SelectedItem
            SerialPort1.Open()
            If SerialPort1.IsOpen Then
                Button1.BackColor = Color.GreenYellow
            End If
        Catch ex As Exception
            MessageBox.Show(ex.Message, "error", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End Try
    End Sub
    Private Sub Button2_Click(sender As System.Object, e As System.EventArgs) Handles Button2.Click
        ' シリアルポートの切断
        If SerialPort1.IsOpen Then
            SerialPort1.Close()
            ' Restores the connect button's colour to show the port is closed.
            Button1.BackColor = Color.WhiteSmoke
        End If
    End Sub
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        ' 送信
        If SerialPort1.IsOpen Then
            ' Sends the single ASCII byte 'G'. Any other bytes left in SendData from earlier
            ' commands are not sent.
            SendData(0) = &H47
            SerialPort1.Write(SendData, 0, 1)
        End If

    End Sub
    Private Sub Button10_Click(sender As System.Object, e As System.EventArgs) Handles Button10.Click
        If Writing Then Exit Sub
        ' 送信
        If SerialPort1.IsOpen Then
            ' Same single-byte form as Button3, with ASCII 'F'.
            SendData(0) = &H46
            SerialPort1.Write(SendData, 0, 1)
        End If

    End Sub
    Public Delegate Sub AddDatadelegate(ByVal str As String)
    ''' <summary>
    ''' Runs on a serial worker thread, so it must not touch TextBox1 directly. It reads all waiting
    ''' bytes, drops zero bytes and turns each other byte into a character with Chr. BeginInvoke
    ''' then hands the text to AddData on the UI thread.
    ''' </summary>
    Private Sub SerialPort1_DataReceived(ByVal sender As Object, ByVal e As System.IO.Ports.SerialDataReceivedEventArgs) Handles SerialPort1.DataReceived
        '受信したデータを表示する
        Dim deleAddData As New AddDatadelegate(AddressOf AddData)
        Dim b(SerialPort1.BytesToRead - 1) As Byte
        SerialPort1.Read(b, 0, b.Length)
        ReadStr = ""
        For i As Integer = 0 To b.Length - 1
            If b(i) <> 0 Then
                ReadStr = ReadStr & Chr(b(i))
            End If
        Next
        Me.BeginInvoke(deleAddData, ReadStr)
    End Sub
    Private Sub AddData(ByVal str As String) ' String型の引数を持つSub

        ' Appends the text and moves the caret to the end, so the box scrolls to the latest reply.
        TextBox1.Text = TextBox1.Text & str
        TextBox1.SelectionStart = TextBox1.Text.Length
        TextBox1.ScrollToCaret()

    End Sub
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        If Writing Then Exit Sub
        '識別記号書き込み
        Call AddrSet(10)
        WriteData(0) = &H4A 'J
        WriteData(1) = &H4F 'O
        WriteData(2) = &H59 'Y
        WriteData(3) = &H53 'S
        WriteData(4) = &H54 'T
        WriteData(5) = &H49 'I
        WriteData(6) = &H43 'C
        WriteData(7) = &H20
        WriteData(8) = &H54 'T
        WriteData(9) = &H57 'W
        WriteData(10) = &H49 'I
        WriteData(11) = &H4E 'N
        WriteData(12) = &H20
        WriteData(13) = &H31 '1
        WriteData(14) = &H30 '0
        WriteData(15) = &H30 '0
        Call WriteDataSub(WriteData, 16)

    End Sub
    Private Sub AddrSet(ByVal addr As Integer)
        '書き込み開始アドレスの設定
        If (addr >= 0) And (addr <= 2047) Then

            ' Addresses outside 0 to 2047 skip this block and send nothing.
            AddrSt = addr.ToString
            AddrSt = "00000" & AddrSt
            ' Example: addr 100 gives "00000100", and Right keeps "0100", so the command becomes
            ' 'A' followed by ASCII '0','1','0','0'.
            AddrSt = Microsoft.VisualBasic.Strings.Right(AddrSt, 4)
            SendData(0) = 65
            ' Adding 48 to a parsed digit gives that digit's ASCII code.
            SendData(1) = (System.Byte.Parse(Mid(AddrSt, 1, 1)) + 48)
            SendData(2) = (System.Byte.Parse(Mid(AddrSt, 2, 1)) + 48)
            SendData(3) = (System.Byte.Parse(Mid(AddrSt, 3, 1)) + 48)
            SendData(4) = (System.Byte.Parse(Mid(AddrSt, 4, 1)) + 48)
            If SerialPort1.IsOpen Then
                SerialPort1.Write(SendData, 0, 5)
            End If

        End If

    End Sub
    Private Sub WriteDataSub(ByVal aly() As Byte, ByVal no As Integer)
        Dim cnt As Integer
        ' Sends the first no bytes of aly one at a time. Each byte gets a 'W' command with the
        ' value as three ASCII digits, a pause, then a single 'I' byte.
        For cnt = 0 To no - 1
            Data = aly(cnt)
            If (Data >= 0) And (Data <= 255) Then

                DataSt = Data.ToString
                DataSt = "000" & DataSt
                ' Example: value 7 becomes "0007", and Right keeps "007", so the device receives
                ' 'W','0','0','7'.
                DataSt = Microsoft.VisualBasic.Strings.Right(DataSt, 3)
                SendData(0) = &H57
                SendData(1) = (System.Byte.Parse(Mid(DataSt, 1, 1)) + 48)
                SendData(2) = (System.Byte.Parse(Mid(DataSt, 2, 1)) + 48)
                SendData(3) = (System.Byte.Parse(Mid(DataSt, 3, 1)) + 48)
                If SerialPort1.IsOpen Then
                    SerialPort1.Write(SendData, 0, 4)
                End If
                Call Wait_time()
                SendData(0) = &H49
                If SerialPort1.IsOpen Then
                    SerialPort1.Write(SendData, 0, 1)
                End If
            End If
        Next
    End Sub

    Private Sub Button5_Click(sender As System.Object, e As System.EventArgs) Handles Button5.Click
        If Writing Then Exit Sub
        ofd.Filter = "(*.da1)|*.da1"
        If ofd.ShowDialog() = DialogResult.OK Then
            Console.WriteLine(ofd.FileName)
        Else
            Exit Sub
        End If
        ' Encoding.Default reads the file in the system's ANSI code page.
        Dim sr As New StreamReader(ofd.FileName, System.Text.Encoding.Default)
        ' Only indexes 1 to 21 are cleared, which is the count Button6 expects. DataCode1 holds up
        ' to index 30, so a file of more than 30 lines stops the read with an exception.
        For count As Integer = 1 To 21
            DataCode1(count) = ""
        Next
        Linecount1 = 1
        ' Lines are stored from index 1, and Linecount1 ends one past the last line; for example,
        ' 21 lines leave it at 22.
        While (sr.Peek() >= 0)
            DataCode1(Linecount1) = sr.ReadLine()
            Linecount1 = Linecount1 + 1
        End While
        sr.Close()


    End Sub
 
    Private Sub Button7_Click(sender As System.Object, e As System.EventArgs) Handles Button7.Click
        If Writing Then Exit Sub
        ofd.Filter = "(*.da2)|*.da2"
        If ofd.ShowDialog() = DialogResult.OK Then
            Console.WriteLine(ofd.FileName)
        Else
            Exit Sub
        End If
        Dim sr As New StreamReader(ofd.FileName, System.Text.Encoding.Default)
        ' Clears the two lines Button8 expects; DataCode2 goes up to index 10.
        For count As Integer = 1 To 2
            DataCode2(count) = ""
        Next
        Linecount2 = 1
        While (sr.Peek() >= 0)
            DataCode2(Linecount2) = sr.ReadLine()
            Linecount2 = Linecount2 + 1
        End While
        sr.Close()

    End Sub

    Private Sub Button6_Click(sender As System.Object, e As System.EventArgs) Handles Button6.Click
        If Writing Then Exit Sub
        Dim cnt1 As Integer
        Dim cnt2 As Integer
        Dim chrdata As String
        ' Runs only when exactly 21 lines were loaded; otherwise the click does nothing.
        If Linecount1 = 22 Then
            Dim addr As Integer = 100
            For cnt1 = 1 To (Linecount1 - 1)
                Call AddrSet(addr)
                Call Wait_time()
                For cnt2 = 0 To 34
                    ' Each line is read as 35 three-character fields spaced one character apart,
                    ' at positions 1, 5, 9 and so on. Every field must be three digits, since
                    ' Byte.Parse rejects anything else.
                    chrdata = Mid(DataCode1(cnt1), (cnt2 * 4) + 1, 3)
                    ' A field of "255" sends no 'W', but the 'I' below still goes out for it.
                    If chrdata <> "255" Then
                        ' Echoes each sent value into TextBox1, one per line.
                        TextBox1.Text = TextBox1.Text & chrdata & vbNewLine
                        SendData(0) = &H57
                        SendData(1) = (System.Byte.Parse(Mid(chrdata, 1, 1)) + 48)
                        SendData(2) = (System.Byte.Parse(Mid(chrdata, 2, 1)) + 48)
                        SendData(3) = (System.Byte.Parse(Mid(chrdata, 3, 1)) + 48)
                        If SerialPort1.IsOpen Then
                            SerialPort1.Write(SendData, 0, 4)
                            Call Wait_time()
                        End If
                    End If
                    SendData(0) = &H49
                    If SerialPort1.IsOpen Then
                        SerialPort1.Write(SendData, 0, 1)
                        Call Wait_time()
                    End If
                Next
                addr = addr + 40
            Next
        End If
    End Sub
    ''' <summary>
    ''' The pause spaces out commands to the device. DoEvents lets queued replies reach TextBox1
    ''' during a long write; Writing keeps another write or load from starting in it.
    ''' </summary>
    Private Sub Wait_time()

        ' Sleep blocks the UI thread for 50 ms per call. A full Button6 write can pause up to 21 ×
        ' (1 + 35 × 2) = 1491 times, about 75 seconds.
        System.Threading.Thread.Sleep(50)
        Writing = True
        System.Windows.Forms.Application.DoEvents()
        Writing = False

    End Sub

    Private Sub Button8_Click(sender As System.Object, e As System.EventArgs) Handles Button8.Click
        If Writing Then Exit Sub
        Dim cnt1 As Integer
        Dim cnt2 As Integer
        Dim chrdata As String
        If Linecount2 = 3 Then
            Dim addr As Integer = 1000
            For cnt1 = 1 To (Linecount2 - 1)
                Call AddrSet(addr)
                Call Wait_time()
                For cnt2 = 0 To 19
                    chrdata = Mid(DataCode2(cnt1), (cnt2 * 4) + 1, 3)
                    If chrdata <> "255" Then
                        TextBox1.Text = TextBox1.Text & chrdata & vbNewLine
                        SendData(0) = &H57
                        SendData(1) = (System.Byte.Parse(Mid(chrdata, 1, 1)) + 48)
                        SendData(2) = (System.Byte.Parse(Mid(chrdata, 2, 1)) + 48)
                        SendData(3) = (System.Byte.Parse(Mid(chrdata, 3, 1)) + 48)
                        If SerialPort1.IsOpen Then
                            SerialPort1.Write(SendData, 0, 4)
                            Call Wait_time()
                        End If
                    End If
                    SendData(0) = &H49
                    If SerialPort1.IsOpen Then
                        SerialPort1.Write(SendData, 0, 1)
                        Call Wait_time()
                    End If
                Next
                addr = addr + 20
            Next
        End If
    End Sub
 
    Private Sub Button9_Click(sender As System.Object, e As System.EventArgs) Handles Button9.Click
        If Writing Then Exit Sub
        ofd.Filter = "(*.da3)|*.da3"
        If ofd.ShowDialog() = DialogResult.OK Then
            Console.WriteLine(ofd.FileName)
        Else
            Exit Sub
        End If
        Dim sr As New StreamReader(ofd.FileName, System.Text.Encoding.Default)
        ' Clears the ten lines Button11 expects; DataCode3 goes up to index 20.
        For count As Integer = 1 To 10
            DataCode3(count) = ""
        Next
        Linecount3 = 1
        While (sr.Peek() >= 0)
            DataCode3(Linecount3) = sr.ReadLine()
            Linecount3 = Linecount3 + 1
        End While
        sr.Close()
    End Sub

    Private Sub Button11_Click(sender As System.Object, e As System.EventArgs) Handles Button11.Click
        If Writing Then Exit Sub
        Dim cnt1 As Integer
        Dim cnt2 As Integer
        Dim chrdata As String
        If Linecount3 = 11 Then
            Dim addr As Integer = 1500
            For cnt1 = 1 To (Linecount3 - 1)
                Call AddrSet(addr)
                Call Wait_time()
                For cnt2 = 0 To 9
                    chrdata = Mid(DataCode3(cnt1), (cnt2 * 4) + 1, 3)
                    If chrdata <> "255" Then
                        TextBox1.Text = TextBox1.Text & chrdata & vbNewLine
                        SendData(0) = &H57
                        SendData(1) = (System.Byte.Parse(Mid(chrdata, 1, 1)) + 48)
                        SendData(2) = (System.Byte.Parse(Mid(chrdata, 2, 1)) + 48)
                        SendData(3) = (System.Byte.Parse(Mid(chrdata, 3, 1)) + 48)
                        If SerialPort1.IsOpen Then
                            SerialPort1.Write(SendData, 0, 4)
                            Call Wait_time()
                        End If
                    End If
                    SendData(0) = &H49
                    If SerialPort1.IsOpen Then
                        SerialPort1.Write(SendData, 0, 1)
                        Call Wait_time()
                    End If
                Next
                addr = addr + 10
            Next
        End If
    End Sub
End Class
