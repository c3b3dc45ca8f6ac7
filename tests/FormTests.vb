Imports System.IO
Imports System.Reflection
Imports System.Windows.Forms
Imports Xunit

' Runs frmConfigModbus as the program shows it, with the WSMBS stand-in talking to the device
' stand-in over a socat line named COM11 in the working directory.
Public Class FormTests
    Implements IDisposable

    ''' <summary>
    ''' xUnit builds a new FormTests for each test, so every test gets a fresh form, an empty boxes
    ''' list and no line.
    ''' </summary>
    Private ReadOnly form As New Slaveset.frmConfigModbus
    ''' <summary>
    ''' Holds the text of each message box that ClickButton closed, in order; tests compare the
    ''' whole list, so an extra or missing box fails them.
    ''' </summary>
    Private ReadOnly boxes As New List(Of String)
    ''' <summary>
    ''' Stays Nothing in tests that lay no line, and Dispose then skips the kill and the delete.
    ''' </summary>
    Private line As Process

    Public Sub New()
        ' Showing the form raises its Load event, which fills the lists that
        ' LoadFillsBothListsAndLeavesChangeOff checks.
        form.Show()
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        form.Dispose()
        If line IsNot Nothing Then
            ' Deleting COM11 makes the next test's LayLine wait for a new link instead of finding
            ' a stale one.
            line.Kill()
            line.WaitForExit()
            File.Delete("COM11")
        End If
    End Sub

    ''' <summary>
    ''' Returns Object so that callers can use .Text, .SelectedIndex or .PerformClick late bound;
    ''' only direct children of the form are searched by name.
    ''' </summary>
    Private Function Find(ByVal name As String) As Object
        Return form.Controls(name)
    End Function

    Private Sub LayLine(ByVal register As String, ByVal value As String)
        line = Process.Start("socat", "pty,raw,echo=0,link=COM11 ""EXEC:mono Device.exe " & register & " " & value & """")
        ' socat starts asynchronously, so this polls every 50 ms until the link exists.
        Do Until File.Exists("COM11")
            Threading.Thread.Sleep(50)
        Loop
    End Sub

    ' Clicks a button; a timer on this thread closes each message box that the click shows and keeps its
    ' text, which Mono's message box holds in msgbox_text.
    Private Sub ClickButton(ByVal name As String)
        ' PerformClick runs the handler at once; a message box it shows pumps messages on this
        ' thread, and that is when this timer ticks, so the timer must start before the click.
        Dim closer As New Timer With {.Interval = 100}
        AddHandler closer.Tick,
            Sub()
                ' ToList copies the matching forms first, because closing a form changes
                ' OpenForms.
                For Each box In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Text = "ELVOVEX ID Programmer").ToList()
                    boxes.Add(box.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(box))
                    box.Close()
                Next
            End Sub
        closer.Start()
        Find(name).PerformClick()
        ' Disposing stops the timer, so it cannot close boxes during a later click.
        closer.Dispose()
    End Sub

    Private Sub Scan(ByVal product As Integer)
        ' Index 0 is EM_AWARE and index 1 is WS&GM, as the load test shows.
        Find("cboProduct").SelectedIndex = product
        ClickButton("btnScan")
    End Sub

    <Fact>
    Public Sub LoadFillsBothListsAndLeavesChangeOff()
        Dim product As ComboBox = Find("cboProduct"), com As ComboBox = Find("cboCOM")
        Assert.Equal({"EM_AWARE", "WS&GM"}, product.Items.Cast(Of String))
        Assert.Equal("WS&GM", product.SelectedItem)
        Assert.Equal(Enumerable.Range(1, 20).Select(Function(n) "COM" & n), com.Items.Cast(Of String))
        Assert.Equal("COM11", com.SelectedItem)
        Assert.False(Find("btnChange").Enabled)
    End Sub

    <Theory>
    <InlineData(0, "0")>
    <InlineData(1, "32")>
    Public Sub ScanFindsTheDeviceByTheProductsRegister(ByVal product As Integer, ByVal register As String)
        File.Delete("scs.ico") ' the search window takes its icon from its resources, not the working directory
        LayLine(register, "&H73C")
        Scan(product)
        ' 7 is the high byte of 0x73C.
        Assert.Equal("7", Find("txtModAddr").Text)
        Assert.False(Find("btnScan").Enabled)
        Assert.True(Find("btnChange").Enabled)
        Assert.Empty(boxes)
    End Sub

    <Fact>
    Public Sub ChangeWritesTheAddressIntoTheHighByte()
        LayLine("32", "&H73C")
        Scan(1)
        Find("txtNewModAddr").Text = "5"
        ClickButton("btnChange")
        Assert.Equal({"Modbus address changed"}, boxes)
        Assert.True(Find("btnScan").Enabled)
        Assert.False(Find("btnChange").Enabled)
        Scan(1)
        Assert.Equal("5", Find("txtModAddr").Text)
        ' The high byte becomes 5 and the low byte 0x3C is kept: 5 * 256 + 0x3C = 0x53C. The
        ' second scan finds 5 because the device now answers only address 5.
        Assert.Equal(&H53C, form.registers(0))
    End Sub

    <Theory>
    <InlineData("abc", "ID range is 1-32")>
    <InlineData("0", "Slave range is 1-32")>
    <InlineData("33", "Slave range is 1-32")>
    Public Sub ChangeRefusesAnAddressOutOfRangeAndWritesNothing(ByVal text As String, ByVal message As String)
        LayLine("32", "&H73C")
        Scan(1)
        Find("txtNewModAddr").Text = text
        ClickButton("btnChange")
        Assert.Equal({message}, boxes)
        Dim registers(0) As Short
        ' A direct read of register &H20 (32) at slave 7 still gives 0x73C, so nothing was
        ' written. NoError also shows the port was left open.
        Assert.Equal(WSMBS.Result.NoError, form.WsmbsControl.ReadHoldingRegisters(7, &H20, 1, registers))
        Assert.Equal(&H73C, registers(0))
    End Sub

    <Fact>
    Public Sub ScanWithNoDeviceAnsweringSaysSoAndClosesThePort()
        ' 0x2100 puts 33 in the high byte, outside 1-32, so the device stays silent for the scan.
        LayLine("32", "&H2100")
        Scan(1)
        Assert.Equal({"Cannot find device"}, boxes)
        Assert.False(Find("btnChange").Enabled)
        Dim registers(0) As Short
        ' The device would answer slave 33, so this read fails only because the port is closed.
        Assert.NotEqual(WSMBS.Result.NoError, form.WsmbsControl.ReadHoldingRegisters(33, &H20, 1, registers))
    End Sub

    <Fact>
    Public Sub ScanOfAPortWithNoLineShowsTheComponentsError()
        ' No link named COM3 exists, so opening the port fails and the form shows the component's
        ' error text.
        Find("cboCOM").SelectedItem = "COM3"
        Scan(1)
        Assert.Equal({form.WsmbsControl.GetLastErrorString()}, boxes)
        Assert.StartsWith("Cannot open port COM3", boxes(0))
        Assert.False(Find("btnChange").Enabled)
    End Sub

End Class
