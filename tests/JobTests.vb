Imports System.Reflection
Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives frmMain through its own buttons, as a user does, with the analyzers of the stand-in
' stubs/SiUSBXp named by SIUSBXP_DEVICES and the sheet printed by the stand-in stubs/Excel.
Public Class JobTests
    ''' <summary>
    ''' Text of the first box an opened analyzer shows, ahead of the read result or the no-data
    ''' message.
    ''' </summary>
    Private Const Prompt = "PRESS AND HOLD 'LIGHT' BUTTON ON ANALYZER UNTIL IT'S DISPLAY FLASHES THEN PRESS OK"

    Private Shared Function Button(Form As frmMain, Name As String) As Button
        ' Find also searches nested containers; indexing (0) throws IndexOutOfRangeException when
        ' no control has that name.
        Return DirectCast(Form.Controls.Find(Name, True)(0), Button)
    End Function

    ' Clicks the button and answers each message box that opens, returning their texts.
    Private Shared Function ClickAnswering(Clicked As Button) As List(Of String)
        Dim Messages As New List(Of String)
        ' The click blocks until each modal box it opens is closed, and this timer's ticks still
        ' run inside the box's own message loop, so closing boxes here is what lets PerformClick
        ' return.
        Dim Answer As New Timer With {.Interval = 20}
        AddHandler Answer.Tick,
            Sub()
                For Each Open As Form In Application.OpenForms
                    If Open.Modal Then
                        ' One box is closed per tick, so a second box from the same click is
                        ' answered on a later tick and recorded in the order shown.
                        Dim Text = Open.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance)
                        Messages.Add(CStr(Text.GetValue(Open)))
                        Open.Close()
                        Exit For
                    End If
                Next
            End Sub
        Answer.Start()
        Clicked.PerformClick()
        ' Disposing stops the timer so no tick runs during a later test.
        Answer.Dispose()
        Return Messages
    End Function

    ' Shows a new window and clicks FIND ANALYZER AND DOWNLOAD DATA with these analyzer files.
    Private Shared Function Download(Form As frmMain, Devices As String) As List(Of String)
        ' Takes paths joined by ":"; the list shows each file's name, so a full temp path ending
        ' ANALYZER-A lists as ANALYZER-A.
        Environment.SetEnvironmentVariable("SIUSBXP_DEVICES", Devices)
        Form.Show()
        Return ClickAnswering(Form.cmdUpdateDeviceList)
    End Function

    Private Shared Function AnalyzerFile(Name As String, Bytes As Byte()) As String
        ' A fixed name in the temp folder means a rerun overwrites the earlier file.
        Dim Path = IO.Path.Combine(IO.Path.GetTempPath(), Name)
        IO.File.WriteAllBytes(Path, Bytes)
        Return Path
    End Function

    <Fact>
    Public Sub StartOpensTheWindowWithExcelDisabled()
        Dim Title As String = Nothing
        Dim ExcelEnabled As Boolean = True
        Dim Look As New Timer With {.Interval = 20}
        AddHandler Look.Tick,
            Sub()
                Look.Stop()
                Dim Main = Application.OpenForms.OfType(Of frmMain)().Single()
                Title = Main.Text
                ExcelEnabled = Button(Main, "cmdCreateExcelFile").Enabled
                Main.Close()
            End Sub
        ' Invoke blocks while the window runs, so the timer starts first; its tick reads the
        ' window and then closes it, which lets Invoke return.
        Look.Start()
        GetType(frmMain).Assembly.EntryPoint.Invoke(Nothing, {New String() {}})
        Assert.Equal("USB File Transfer", Title)
        Assert.False(ExcelEnabled)
    End Sub

    <Fact>
    Public Sub CloseClosesTheWindow()
        Dim Form As New frmMain
        Form.Show()
        Form.cmdClose.PerformClick()
        Assert.True(Form.IsDisposed)
    End Sub

    <Fact>
    Public Sub DownloadListsAnalyzersAndReadsTheFirst()
        ' Bytes count 0 to 250 and wrap, so byte 251 is 0 and byte 252 is 1.
        Dim Sent = Enumerable.Range(0, 1320).Select(Function(i) CByte(i Mod 251)).ToArray()
        Dim Form As New frmMain
        Dim Messages = Download(Form, AnalyzerFile("ANALYZER-A", Sent) & ":" & AnalyzerFile("ANALYZER-B", New Byte(1319) {}))
        Assert.Equal({"ANALYZER-A", "ANALYZER-B"}, Form.cmbDevice.Items.Cast(Of String)())
        Assert.Equal({Prompt, "DATA WAS READ SUCCESSFULLY"}, Messages)
        ' Buf_W's first 1320 bytes match A's pattern, which the all-zero B would not, so only the
        ' first analyzer was read.
        Assert.Equal(Sent, Buf_W.Take(1320))
        Assert.True(Button(Form, "cmdCreateExcelFile").Enabled)
        Form.Close()
    End Sub

    <Fact>
    Public Sub DownloadFailuresLeaveExcelDisabled()
        ' New Byte(98) holds 99 bytes, fewer than the 1320 sent in a good read; an empty list
        ' shows no box, and a missing file is still listed.
        Dim Cases = {
            (Devices:="", Listed:=0, Messages:=New String() {}),
            (Devices:=IO.Path.Combine(IO.Path.GetTempPath(), "NO-SUCH-ANALYZER"), Listed:=1,
             Messages:={"Hardware Error- Can't Open Device"}),
            (Devices:=AnalyzerFile("SHORT", New Byte(98) {}), Listed:=1,
             Messages:={Prompt, "NO DATA WAS SENT- IS UNIT ON AND IN MAIN MENU MODE?"})}
        For Each Failure In Cases
            Dim Form As New frmMain
            Assert.Equal(Failure.Messages, Download(Form, Failure.Devices))
            Assert.Equal(Failure.Listed, Form.cmbDevice.Items.Count)
            Assert.False(Button(Form, "cmdCreateExcelFile").Enabled)
            Form.Close()
        Next
    End Sub

    <Fact>
    Public Sub ExcelLaysOutTheDownloadedRecords()
        ' Unused dates and empty readings are all 255. Record 0: an unused first entry, a dated
        ' second entry with the readings 123 and empty, then an unused third entry.
        Dim Sent = Enumerable.Repeat(CByte(255), 1320).ToArray()
        ' The 22 bytes split eleven and eleven: "ACME HEATIN" lands in A3 and "BOB JONES  " in
        ' B12, trailing spaces kept.
        Text.Encoding.ASCII.GetBytes("ACME HEATINBOB JONES  ").CopyTo(Sent, 0)
        Dim Entry1 As Byte() = {24, 5, 17, 0, 123}
        ' From these bytes the sheet should show 5/17/ 2024 for 24, 5 and 17, and 12.3 in D4 for
        ' 123.
        Entry1.CopyTo(Sent, 33)
        Dim Form As New frmMain
        Download(Form, AnalyzerFile("ANALYZER", Sent))

        Dim Printed As New IO.StringWriter
        Dim Shown = Console.Out
        ' The Finally restores standard output even if the click throws.
        Console.SetOut(Printed)
        Try
            Button(Form, "cmdCreateExcelFile").PerformClick()
        Finally
            Console.SetOut(Shown)
        End Try
        Dim Cells As New Dictionary(Of String, String)
        For Each Line In Printed.ToString().Split({vbLf}, StringSplitOptions.RemoveEmptyEntries)
            Dim Parts = Line.Split({" = "}, 2, StringSplitOptions.None)
            ' Splitting at the first " = " only keeps any later one in the value; TrimEnd drops a
            ' Windows carriage return, and a repeated address keeps its last value.
            Cells(Parts(0)) = Parts(1).TrimEnd(vbCr)
        Next

        Assert.Equal("Zalrirex Inc. A/C ANALYZER DATA", Cells("B1"))
        Assert.Equal("ACME HEATIN", Cells("A3"))
        Assert.Equal("BOB JONES  ", Cells("B12"))
        Assert.Equal("--/--/----", Cells("C3"))
        Assert.Equal("5/17/ 2024", Cells("C4"))
        Assert.Equal("5/17/ 2024", Cells("C5"))
        Assert.Equal("12.3", Cells("D4"))
        Assert.Equal(" ", Cells("E4"))
        ' Creating the sheet also closes the window.
        Assert.True(Form.IsDisposed)
    End Sub
End Class
