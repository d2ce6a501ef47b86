Imports Xunit

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

' Drives frmMain through its own buttons, as a user does.
Public Class JobTests
    Private Shared Function Button(Form As frmMain, Name As String) As Button
        Return DirectCast(Form.Controls.Find(Name, True)(0), Button)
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
                ExcelEnabled = Button(Main, "Button3").Enabled
                Main.Close()
            End Sub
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
End Class
