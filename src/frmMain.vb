' Reads a fixed block of records from a USB-attached analyzer and lays it out as a formatted Excel
' sheet. The device-list button counts the attached devices, opens the first one, waits for its
' receive queue to fill, and copies 1320 bytes into the shared buffer Buf_W. Only after that read
' succeeds is the export button enabled. Its handler builds headers and borders in a new workbook,
' then decodes Buf_W record by record into rows 3 to 102. The Excel application is created with
' the form and is quit on close unless a sheet was shown.
Imports Excel = Microsoft.Office.Interop.Excel

Public Class frmMain

    'variables defined for EXCEL use
    Dim xlApp As Excel.Application = New Excel.ApplicationClass
    ''' <summary>
    ''' Workbook and sheet are assigned only in the export handler; the Excel application above
    ''' already exists from the moment the form is built.
    ''' </summary>
    Dim xlWorkBook As Excel.Workbook
    Dim xlWorkSheet As Excel.Worksheet

    Private Sub cmdClose_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdClose.Click
        Close()
    End Sub


    Private Sub cmdUpdateDeviceList_Click(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles cmdUpdateDeviceList.Click

        Dim NumDevices, NumBytesRead As Integer
        Dim StringBuffer(SI_MAX_DEVICE_STRLEN) As Byte
        Dim Value As Short
        Dim TempString As String

        Dim Count As Integer = 0

        ' Get a list of devices that have been plugged into the PC
        cmbDevice.Items.Clear()
        cmbDevice.ResetText()
        Status = SI_GetNumDevices(NumDevices)


        If (Status = SI_SUCCESS) Then
            ' Get the product string for device
            For Value = 0 To NumDevices - 1
                ' Each device's string is fetched with the SI_RETURN_SERIAL_NUMBER option and
                ' converted from the byte buffer before being listed at the same index as the
                ' device number.
                Status = SI_GetProductString(Value, StringBuffer(0), SI_RETURN_SERIAL_NUMBER)
                TempString = ConvertToVBString(StringBuffer)
                cmbDevice.Items.Insert(Value, TempString)
            Next Value

            cmbDevice.SelectedIndex = 0
        Else
            cmbDevice.SelectedIndex = -1
        End If


        ' Only the first listed device is ever opened, because this block runs just when the step
        ' above selected index 0.
        If (cmbDevice.SelectedIndex = 0) Then

            ' We have selected a device. Let's connect to the device.
            Status = SI_Open(cmbDevice.SelectedIndex, hUSBDevice)
            If (Status = SI_SUCCESS) Then
                ' Set the timeout. It's set to 10 seconds.
                Status = SI_SetTimeouts(10000, 10000)


                ' Set the baud rate.
                Status = SI_SetBaudRate(hUSBDevice, 9600)

                ' Purge any characters that might be still in the buffers
                Status = SI_FlushBuffers(hUSBDevice, 1, 1)

                MsgBox("PRESS AND HOLD 'LIGHT' BUTTON ON ANALYZER UNTIL IT'S DISPLAY FLASHES THEN PRESS OK")

                ' Polls the receive queue up to 10000 times with no pause between checks, stopping
                ' once Count reaches 1319 bytes, one short of the full 1320-byte block.
                For Value = 1 To 10000

                    Dim queuesize As Short

                    SI_CheckRXQueue(hUSBDevice, Count, queuesize)

                    If (Count >= 1319) Then

                        Exit For
                    End If

                Next


                ' Any queue of 100 bytes or more is treated as a transfer, and the full 1320 bytes
                ' are then read into Buf_W.
                If Count > 99 Then

                    DeviceRead(Buf_W, 1320, NumBytesRead)

                    MsgBox("DATA WAS READ SUCCESSFULLY")

                    SI_Close(hUSBDevice)

                    ' The export button stays disabled from form load until this point, so the
                    ' export handler only runs after Buf_W has been filled by a read.
                    cmdCreateExcelFile.Enabled = True

                    cmdCreateExcelFile.BackColor = Color.LightGreen


                Else

                    SI_Close(hUSBDevice)


                    MsgBox("NO DATA WAS SENT- IS UNIT ON AND IN MAIN MENU MODE?")

                End If


            Else
                MsgBox("Hardware Error- Can't Open Device")

            End If


        End If


    End Sub


    ''' <summary>
    ''' Starting with export disabled keeps the sheet from being built from an empty buffer.
    ''' </summary>
    Private Sub frmMain_Load(ByVal eventSender As System.Object, ByVal eventArgs As System.EventArgs) Handles MyBase.Load
        'Update dialog

        cmdCreateExcelFile.Enabled = False

    End Sub

    ''' <summary>
    ''' Because Excel starts with the form, closing without an export would otherwise leave a hidden
    ''' Excel process behind.
    ''' </summary>
    Private Sub frmMain_FormClosed(ByVal eventSender As System.Object, ByVal eventArgs As System.Windows.Forms.FormClosedEventArgs) Handles MyBase.FormClosed
        ' Excel is left running only once a sheet has been shown to the user.
        If Not xlApp.Visible Then xlApp.Quit()
    End Sub


    Private Sub txtTransfer_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub web_data_TextChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub CheckBox1_CheckedChanged(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub Label4_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
    End Sub

    Private Sub cmbDevice_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmbDevice.SelectedIndexChanged

    End Sub


    Private Sub Label2_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)

    End Sub

    Private Sub cmdCreateExcelFile_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdCreateExcelFile.Click

        xlWorkBook = xlApp.Workbooks.Add
        xlApp.Visible = True
        xlWorkSheet = xlWorkBook.Sheets("Sheet1")


        With xlWorkSheet
            .Range("B1").Value = "Zalrirex Inc. A/C ANALYZER DATA"
            .Range("A2").Value = "CUSTOMER"
            .Range("B2").Value = "TECHNICIAN"
            .Range("C2").Value = "  DATE   "
            .Range("D2").Value = "TARGET SUPERHEAT"
            .Range("E2").Value = "ACTUAL SPLIT"
            .Range("F2").Value = "ACTUAL SUPERHEAT"
            .Range("G2").Value = "ACTUAL SUBCOOL"

            ' Format first printed line
            With .Range("A1:G1").Interior
                .ColorIndex = 5
            End With

            With .Range("A1:G1").Font
                .ColorIndex = 2
                .Size = 24
                .Name = "Tahoma"
                .Bold = True

            End With

            'Format second printed line
            With .Range("A2:G2").Interior
                .ColorIndex = 5
            End With

            With .Range("A2:G2").Font
                .ColorIndex = 2
                .Size = 12
                .Name = "Tahoma"
                .Bold = True
            End With

            ' One decimal place matches the readings, which are stored as tenths and divided by
            ' ten below.
            .Range("D2:G102").NumberFormat = "0.0"
            'format cell borders
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlEdgeLeft)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlEdgeTop)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlEdgeBottom)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlEdgeRight)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlInsideVertical)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
            With .Range("A2:G102").Borders(Excel.XlBordersIndex.xlInsideHorizontal)
                .LineStyle = Excel.XlLineStyle.xlContinuous
                .ColorIndex = 0
                .TintAndShade = 0
                .Weight = Excel.XlBorderWeight.xlThin
            End With
        End With

        'cell's horizontal alignment of entire sheet
        xlWorkSheet.Range("A2:G102").Columns.AutoFit()

        ' Right alignment covers rows 2 to 110, a little past the last data row 102.
        xlWorkSheet.Rows("2:110").HorizontalAlignment = Excel.Constants.xlRight


        Dim buf_text(10) As Byte

        Dim i, j, index, k, record, column As Integer


        Dim new_customer As String = ""
        Dim new_technician As String = ""
        Dim old_date As String
        Dim raw_reading As Integer
        Dim chars As String

        index = 0


        ' Each record is 132 bytes: two 11-byte text fields, then ten 11-byte entries of three
        ' date bytes and four 2-byte readings; 10 records of 132 give the 1320 bytes read. Record
        ' r, entry j lands on row 3 + 10r + j, so record 9 ends on row 102.
        For record = 0 To 9
            For column = 0 To 1

                For i = 0 To 10

                    buf_text(i) = Buf_W(index)


                    index = index + 1

                Next


                ' All 11 bytes are decoded, so whatever fills the end of a shorter name stays in
                ' the cell text.
                chars = System.Text.Encoding.ASCII.GetString(buf_text)

                ' This cell is written again with the same text by the entry loop below, which
                ' repeats the names on all ten rows of the record.
                xlWorkSheet.Range("A3").Offset(10 * record, column).Value = chars

                If column = 0 Then
                    new_customer = chars

                Else

                    new_technician = chars

                End If


            Next column


            For j = 0 To 9

                ' The byte at index is placed last after "/ 20"; for bytes 24, 3, 15 the text is
                ' "3/15/ 2024".
                chars = Buf_W(index + 1) & "/" & Buf_W(index + 2) & "/ 20" & Buf_W(index)

                ' A byte above 31 marks the date as unusable. At index 22, the first date of the
                ' first record, there is no earlier date, so dashes are shown; every later bad
                ' date, including the first one of later records, repeats the previous date
                ' written.
                If Buf_W(index) > 31 Or Buf_W(index + 1) > 31 Or Buf_W(index + 2) > 31 Then

                    chars = "--/--/----"

                    If index > 22 Then

                        chars = old_date

                    End If

                End If

                old_date = chars

                index = index + 3

                xlWorkSheet.Range("C3").Offset(10 * record + j, 0).Value = chars

                'type column

                xlWorkSheet.Range("A3").Offset(10 * record + j, 0).Value = new_customer
                xlWorkSheet.Range("A3").Offset(10 * record + j, 1).Value = new_technician


                'get the four readings
                For k = 0 To 3

                    ' The first byte is the high byte: bytes 1 and 44 give 300, shown as 30.0.
                    raw_reading = 256 * Buf_W(index) + Buf_W(index + 1)

                    Dim reading As Single = raw_reading / 10


                    ' The cell is blanked first and keeps the blank unless the high byte is below
                    ' 127, so bytes 255, 255 leave " " in the cell.
                    xlWorkSheet.Range("D3").Offset(10 * record + j, k).Value = " "


                    If Buf_W(index) < 127 Then

                        xlWorkSheet.Range("D3").Offset(10 * record + j, k).Value = reading

                    End If

                    index = index + 2

                Next k


            Next j


        Next record

        ' Closing the form runs FormClosed, and since Excel was made visible above it stays open
        ' with the finished sheet.
        Me.Close()

    End Sub

    Private Sub Panel1_Paint(ByVal sender As Object, ByVal e As System.Windows.Forms.PaintEventArgs) Handles Panel1.Paint

    End Sub
End Class
