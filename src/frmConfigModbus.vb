' Finds one Modbus RTU slave on a chosen serial port and rewrites its slave ID. The scan handler
' opens the port, polls IDs 1 to 32 by reading one holding register, and keeps the first
' responder's ID in modAddr and its register value in registers. The change handler must run after
' a successful scan: it reuses that open connection, ID and value, writes the new ID into the high
' byte and then closes the connection. The product choice selects the register address both
' handlers use.
Imports System
Imports WSMBS

Public Class frmConfigModbus

    Public WsmbsControl As WSMBSControl
    Public Result As Result
    Public comPort As String
    Public product As Byte
    Public address As UInt16
    Public qty As Integer
    Public modAddr As Byte
    Public i As Byte
    ''' <summary>
    ''' Only element 0 is read during the scan and written back on change.
    ''' </summary>
    Public registers(2) As Short
    Public lowByte As Short
    Public newModAddr As UInt16

    Private Sub btnChange_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnChange.Click
        ' Keeps the low byte of the value read during the scan, so the write below changes only
        ' the high byte.
        lowByte = registers(0) And &HFF 'Dummy address
        Try
            newModAddr = Convert.ToUInt16(txtNewModAddr.Text)
        Catch
            MessageBox.Show("ID range is 1-32", "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Return
        End Try
        If newModAddr < 1 Or newModAddr > 32 Then
            MessageBox.Show("Slave range is 1-32", "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Information)
            Exit Sub
        End If

        ' Moves the ID into the high byte: ID 5 becomes &H0500, and with a read value of &H1234
        ' the written register is &H0534.
        newModAddr = newModAddr * &H100

        registers(0) = newModAddr Or lowByte
        Result = WsmbsControl.WriteMultipleRegisters(modAddr, address, 1, registers)
        ' A timeout is reported as a successful change, just like a normal reply.
        If Result = WSMBS.Result.Timeout Or Result = WSMBS.Result.NoError Then
            MessageBox.Show("Modbus address changed", "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Information)
        Else
            MessageBox.Show("Operation failure", "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Error)
        End If
        ' A new scan is needed before another change.
        btnScan.Enabled = True
        btnChange.Enabled = False

        WsmbsControl.Dispose()
        WsmbsControl.Close()
        Exit Sub

    End Sub


    Private Sub frmConfigModbus_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Dim cboItem As Byte

        cboProduct.Items.Add("EM_AWARE")
        cboProduct.Items.Add("WS&GM")

        cboProduct.SelectedIndex = 1

        For cboItem = 1 To 20
            cboCOM.Items.Add("COM" & Trim(Str(cboItem)))
        Next
        ' Index 10 selects COM11, since the list starts with COM1 at index 0.
        cboCOM.SelectedIndex = 10
    End Sub

    Private Sub btnScan_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnScan.Click

        comPort = cboCOM.SelectedItem.ToString

        WsmbsControl = New WSMBSControl
        WsmbsControl.LicenseKey("XXXX-XXXX-XXXX-XXXX-XXXX-XXXX")
        WsmbsControl.Mode = Mode.RTU
        WsmbsControl.PortName = comPort
        WsmbsControl.BaudRate = 19200
        WsmbsControl.StopBits = 1
        WsmbsControl.Parity = Parity.Even
        WsmbsControl.ResponseTimeout = 250

        Result = WsmbsControl.Open
        If Result = Result.NoError Then
            If cboProduct.SelectedIndex = 0 Then
                address = &H0            'Modbus Register for EM AWARE
            End If


            If cboProduct.SelectedIndex = 1 Then
                address = &H20            'Modbus Register for WS&GM
            End If
            frmProcessSearchStation.prbSearch.Minimum = 0
            frmProcessSearchStation.prbSearch.Maximum = 32
            frmProcessSearchStation.prbSearch.Value = 0
            frmProcessSearchStation.Visible = True

            modAddr = 0
            For i = 1 To 32
                frmProcessSearchStation.prbSearch.Value = i
                ' The first ID that answers without error ends the loop, and its value stays in
                ' registers.
                Result = WsmbsControl.ReadHoldingRegisters(i, address, 1, registers)
                If Result = Result.NoError Then
                    modAddr = i
                    frmProcessSearchStation.Visible = False
                    Exit For
                End If
            Next

            frmProcessSearchStation.Visible = False

        Else
            MessageBox.Show(WsmbsControl.GetLastErrorString, "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Error)
            Exit Sub

        End If

        ' modAddr stays 0 when no slave answered, and the connection is then closed; otherwise it
        ' stays open for the change handler.
        If modAddr <> 0 Then
            txtModAddr.Text = Convert.ToString(modAddr)
            btnScan.Enabled = False
            btnChange.Enabled = True

        Else
            MessageBox.Show("Cannot find device", "ELVOVEX ID Programmer", MessageBoxButtons.OK, MessageBoxIcon.Warning)
            WsmbsControl.Dispose()
            WsmbsControl.Close()
        End If

        Exit Sub
    End Sub

    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Label2.Click

    End Sub
End Class
