Imports System.IO
Imports System.IO.Ports
Imports System.Reflection
Imports System.Text
Imports Xunit

' Each test drives a real Form1 against the board stand-in (stubs/board) and reads its image file.
' Run as root under Xvfb with stubs/serial-line.so preloaded (README).
Public Class Form1Tests
    Implements IDisposable

    ''' <summary>
    ''' Device path passed to the board process; Connect selects it in ListBox1, and
    ''' StartListsTheBoardsPort expects Form1 to list it.
    ''' </summary>
    Const Link As String = "/dev/ttyUSB7"
    ''' <summary>
    ''' Memory image file: Start fills it with the initial bytes, the board writes into it, Rom
    ''' reads it back and Dispose deletes it.
    ''' </summary>
    ReadOnly Image As String = Path.GetTempFileName()
    ''' <summary>
    ''' Folder for files loaded through the open dialog; Dispose deletes it with its contents.
    ''' </summary>
    ReadOnly Data As String = Path.Combine(Path.GetTempPath(), "joystic-test")
    Dim Board As Process
    Dim Form As Form1

    Private Sub Start(rom As Byte())
        File.WriteAllBytes(Image, rom)
        ' Climbs four directories up from the test binaries' folder to reach stubs.
        Dim stubs = Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "..", "..", "..", "..", "stubs")
        ' Standard output is redirected only so that Start can block on the board's first line.
        Board = Process.Start(New ProcessStartInfo(Path.Combine(stubs, "board"), Link & " " & Image) With {
            .UseShellExecute = False, .RedirectStandardOutput = True})
        ' Form1 is created only after this returns, so the link already exists when the form is
        ' built and shown.
        Board.StandardOutput.ReadLine() ' the board's first line comes once its link stands
        Form = New Form1()
        Form.Show()
    End Sub

    Private Function Filled(value As Byte) As Byte()
        ' Every image is 2048 bytes, and whole-image comparisons against this array depend on that
        ' size.
        Return Enumerable.Repeat(value, 2048).ToArray()
    End Function

    Private Function Ctl(name As String) As Control
        ' Looks only at Form1's top-level controls, by name.
        Return Form.Controls(name)
    End Function

    Private Sub Click(name As String)
        CType(Ctl(name), Button).PerformClick()
    End Sub

    Private Sub Connect()
        ' The connect succeeds only with the link selected; with nothing selected, Form1 shows the
        ' "error" box instead.
        CType(Ctl("ListBox1"), ListBox).SelectedItem = Link
        Click("Button1")
    End Sub

    Private Sub ConnectAndPermit()
        Connect()
        ' Button3 is the permit that writes need; without it, Button10 leaves the image unchanged.
        Click("Button3")
    End Sub

    Private Function Port() As SerialPort
        ' SerialPort1 is a non-public instance property of Form1, so it is read through
        ' reflection.
        Return Form.GetType().GetProperty("SerialPort1", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form)
    End Function

    ' The board's image once it has taken all that was sent.
    Private Function Rom() As Byte()
        ' A fixed 300 ms pause, not a signal from the board, separates the last click from the
        ' read.
        Threading.Thread.Sleep(300)
        Return File.ReadAllBytes(Image)
    End Function

    ' The next window that opens over Form1 (a dialog or a message box) is handed to answer.
    Private Sub AnswerNextWindow(answer As Action(Of Form))
        ' A Windows Forms timer ticks on the UI thread, so it still fires while the modal window's
        ' loop runs inside the blocked Click.
        Dim timer As New Timer With {.Interval = 100}
        AddHandler timer.Tick,
            Sub()
                ' Any visible form other than Form1 counts, so only one such window should open at
                ' a time.
                Dim window = Application.OpenForms.Cast(Of Form)().FirstOrDefault(Function(f) f IsNot Form AndAlso f.Visible)
                If window IsNot Nothing Then
                    ' Stopped before answering, so answer runs once even if it leaves the window
                    ' open.
                    timer.Stop()
                    answer(window)
                End If
            End Sub
        timer.Start()
    End Sub

    ' Writes lines of three-digit fields to a file and loads it through the open dialog.
    Private Sub LoadFile(button As String, extension As String, lines As IEnumerable(Of Integer()))
        Directory.CreateDirectory(Data)
        Dim name = Path.Combine(Data, "data" & extension)
        ' Each value is zero-padded to three digits and comma-joined, e.g. {3, 255, 200} becomes
        ' "003,255,200".
        File.WriteAllLines(name, lines.Select(Function(l) String.Join(",", l.Select(Function(v) v.ToString("000")))))
        AnswerNextWindow(
            Sub(dialog)
                ' The dialog's editable combo box is the file name field; the full path is typed
                ' there before Open is pressed.
                dialog.Controls.OfType(Of ComboBox)().First(Function(c) c.DropDownStyle = ComboBoxStyle.DropDown).Text = name
                dialog.Controls.OfType(Of Button)().First(Function(b) b.Text = "Open").PerformClick()
            End Sub)
        ' The timer is armed before the click because the click does not return until the dialog
        ' closes.
        Click(button)
    End Sub

    <Fact>
    Sub StartListsTheBoardsPort()
        Start(Filled(255))
        Assert.Contains(Link, CType(Ctl("ListBox1"), ListBox).Items.Cast(Of String)())
    End Sub

    <Fact>
    Sub ConnectTurnsGreenAndShowsAnErrorWithNoPortSelected()
        Start(Filled(255))
        Dim before = Ctl("Button1").BackColor
        Dim box As String = Nothing
        ' Records the message box title and closes the box so that Click can return.
        AnswerNextWindow(Sub(window)
                             box = window.Text
                             window.Close()
                         End Sub)
        Click("Button1")
        Assert.Equal("error", box)
        Assert.Equal(before, Ctl("Button1").BackColor)

        Connect()
        Assert.Equal(Color.GreenYellow, Ctl("Button1").BackColor)
        Assert.True(Port().IsOpen)
    End Sub

    <Fact>
    Sub DisconnectClosesThePort()
        Start(Filled(255))
        ConnectAndPermit()
        Click("Button2")
        Assert.False(Port().IsOpen)
        Assert.Equal(Color.WhiteSmoke, Ctl("Button1").BackColor)
    End Sub

    <Fact>
    Sub EraseAllWorksOnlyAfterPermit()
        ' Starting from all zeros makes an erase show as all 255.
        Start(Filled(0))
        Connect()
        Click("Button10")
        Assert.Equal(Filled(0), Rom())
        Click("Button3")
        Click("Button10")
        Assert.Equal(Filled(255), Rom())
    End Sub

    <Fact>
    Sub IdentifierIsWrittenAtAddress10()
        Start(Filled(255))
        ConnectAndPermit()
        Click("Button4")
        Dim bytes = Rom()
        ' The identifier fills bytes 10 through 25, and bytes 9 and 26 keep 255, so nothing was
        ' written around it.
        Assert.Equal("JOYSTIC TWIN 100", Encoding.ASCII.GetString(bytes, 10, 16))
        Assert.Equal(255, bytes(9))
        Assert.Equal(255, bytes(26))
    End Sub

    ' 21 lines of 35 fields at 100, 140 ... 900; "255" fields leave the byte as it was.
    <Fact>
    Sub CodeFileIsWrittenAndA20LineFileIsNot()
        ' A fill of 7 shows which bytes the write left alone.
        Start(Filled(7))
        ConnectAndPermit()
        LoadFile("Button5", ".da1", Enumerable.Range(0, 21).Select(
                 Function(line) Enumerable.Range(0, 35).Select(
                     Function(n) If(n = 0, line, If(n = 2, 200, If(n = 34, 100 + line, 255)))).ToArray()))
        Click("Button6")
        Dim bytes = Rom()
        Assert.Equal(7, bytes(99))
        For line = 0 To 20
            Dim at = 100 + 40 * line
            Assert.Equal({CByte(line), 7, 200, 7}, bytes.Skip(at).Take(4).ToArray())
            Assert.Equal(100 + line, bytes(at + 34))
            Assert.Equal(7, bytes(at + 35))
        Next

        ' Only 20 lines this time; the image must equal the one before.
        LoadFile("Button5", ".da1", Enumerable.Range(0, 20).Select(Function(line) Enumerable.Repeat(1, 35).ToArray()))
        Click("Button6")
        Assert.Equal(bytes, Rom())
    End Sub

    ' Lines of fields numbered 0, 1, 2 ... land as those bytes from the first address on.
    Private Sub AssertFileLands(load As String, write As String, extension As String, lines As Integer, fields As Integer, first As Integer)
        Start(Filled(255))
        ConnectAndPermit()
        LoadFile(load, extension, Enumerable.Range(0, lines).Select(
                 Function(line) Enumerable.Range(0, fields).Select(Function(n) fields * line + n).ToArray()))
        Click(write)
        Dim bytes = Rom()
        ' Multiplex: 2 × 20 puts 0 to 39 at 1000 to 1039. Direction: 10 × 10 puts 0 to 99 at 1500
        ' to 1599.
        Assert.Equal(Enumerable.Range(0, lines * fields).Select(Function(v) CByte(v)), bytes.Skip(first).Take(lines * fields))
        ' The byte right after the last field keeps its 255.
        Assert.Equal(255, bytes(first + lines * fields))
    End Sub

    <Fact>
    Sub MultiplexFileIsWrittenAt1000And1020()
        AssertFileLands("Button7", "Button8", ".da2", 2, 20, 1000)
    End Sub

    <Fact>
    Sub DirectionFileIsWrittenAt1500To1590()
        AssertFileLands("Button9", "Button11", ".da3", 10, 10, 1500)
    End Sub

    ' Mono never raises DataReceived, so the test raises it as the framework would.
    <Fact>
    Sub RepliesShowInTextBox1WithoutZeroBytes()
        Start(Filled(255))
        ConnectAndPermit()
        ' The expected text keeps O and K but not the zero byte.
        Port().Write(New Byte() {AscW("O"), 0, AscW("K")}, 0, 3)
        Threading.Thread.Sleep(300)
        ' SerialDataReceivedEventArgs has no public constructor, so the first non-public one is
        ' invoked with SerialData.Chars.
        Dim args = GetType(SerialDataReceivedEventArgs).GetConstructors(BindingFlags.NonPublic Or BindingFlags.Instance)(0).Invoke({SerialData.Chars})
        ' Invoking SerialPort's non-public OnDataReceived runs Form1's handler as real incoming
        ' data would.
        GetType(SerialPort).GetMethod("OnDataReceived", BindingFlags.NonPublic Or BindingFlags.Instance, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing).Invoke(Port(), {args})
        ' Processes pending UI messages so that any update the handler queued is applied before
        ' TextBox1 is read.
        Application.DoEvents()
        Assert.Equal("GOK", Ctl("TextBox1").Text)
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        ' Form is Nothing if Start never ran.
        Form?.Dispose()
        ' Waiting for kill to finish before the next test starts another board.
        If Board IsNot Nothing Then Process.Start("kill", Board.Id.ToString()).WaitForExit()
        File.Delete(Image)
        If Directory.Exists(Data) Then Directory.Delete(Data, True)
    End Sub
End Class
