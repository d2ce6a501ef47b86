<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
    Inherits System.Windows.Forms.Form

#Region "Windows Form Designer generated code "
    <System.Diagnostics.DebuggerNonUserCode()> Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        If Disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(Disposing)
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.cmbDevice = New System.Windows.Forms.ComboBox
        Me.CommonDialog1Open = New System.Windows.Forms.OpenFileDialog
        Me.cmdUpdateDeviceList = New System.Windows.Forms.Button
        Me.cmdClose = New System.Windows.Forms.Button
        Me.cmdCreateExcelFile = New System.Windows.Forms.Button
        Me.Panel1 = New System.Windows.Forms.Panel
        Me.Label1 = New System.Windows.Forms.Label
        Me.Panel1.SuspendLayout()
        Me.SuspendLayout()
        '
        'cmbDevice
        '
        Me.cmbDevice.BackColor = System.Drawing.SystemColors.Window
        Me.cmbDevice.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmbDevice.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmbDevice.ForeColor = System.Drawing.SystemColors.WindowText
        Me.cmbDevice.Location = New System.Drawing.Point(108, 82)
        Me.cmbDevice.Name = "cmbDevice"
        Me.cmbDevice.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmbDevice.Size = New System.Drawing.Size(158, 24)
        Me.cmbDevice.TabIndex = 1
        '
        'cmdUpdateDeviceList
        '
        Me.cmdUpdateDeviceList.BackColor = System.Drawing.SystemColors.Control
        Me.cmdUpdateDeviceList.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdUpdateDeviceList.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdUpdateDeviceList.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdUpdateDeviceList.Location = New System.Drawing.Point(93, 130)
        Me.cmdUpdateDeviceList.Name = "cmdUpdateDeviceList"
        Me.cmdUpdateDeviceList.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdUpdateDeviceList.Size = New System.Drawing.Size(194, 116)
        Me.cmdUpdateDeviceList.TabIndex = 2
        Me.cmdUpdateDeviceList.Text = "FIND ANALYZER AND DOWNLOAD DATA"
        Me.cmdUpdateDeviceList.UseVisualStyleBackColor = False
        '
        'cmdClose
        '
        Me.cmdClose.BackColor = System.Drawing.SystemColors.Control
        Me.cmdClose.Cursor = System.Windows.Forms.Cursors.Default
        Me.cmdClose.Font = New System.Drawing.Font("Arial", 10.2!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdClose.ForeColor = System.Drawing.SystemColors.ControlText
        Me.cmdClose.Location = New System.Drawing.Point(592, 8)
        Me.cmdClose.Name = "cmdClose"
        Me.cmdClose.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.cmdClose.Size = New System.Drawing.Size(104, 34)
        Me.cmdClose.TabIndex = 3
        Me.cmdClose.Text = "Close"
        Me.cmdClose.UseVisualStyleBackColor = False
        '
        'cmdCreateExcelFile
        '
        Me.cmdCreateExcelFile.Font = New System.Drawing.Font("Arial", 12.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cmdCreateExcelFile.Location = New System.Drawing.Point(415, 143)
        Me.cmdCreateExcelFile.Name = "cmdCreateExcelFile"
        Me.cmdCreateExcelFile.Size = New System.Drawing.Size(189, 90)
        Me.cmdCreateExcelFile.TabIndex = 20
        Me.cmdCreateExcelFile.Text = "CREATE EXCEL FILE"
        Me.cmdCreateExcelFile.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.BackColor = System.Drawing.SystemColors.MenuHighlight
        Me.Panel1.BorderStyle = System.Windows.Forms.BorderStyle.Fixed3D
        Me.Panel1.Controls.Add(Me.Label1)
        Me.Panel1.Controls.Add(Me.cmbDevice)
        Me.Panel1.Controls.Add(Me.cmdCreateExcelFile)
        Me.Panel1.Controls.Add(Me.cmdClose)
        Me.Panel1.Controls.Add(Me.cmdUpdateDeviceList)
        Me.Panel1.Dock = System.Windows.Forms.DockStyle.Top
        Me.Panel1.Location = New System.Drawing.Point(0, 0)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(713, 384)
        Me.Panel1.TabIndex = 20
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(105, 54)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(149, 16)
        Me.Label1.TabIndex = 21
        Me.Label1.Text = "ANALYZER DEVICE  #"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(713, 383)
        Me.Controls.Add(Me.Panel1)
        Me.Cursor = System.Windows.Forms.Cursors.Default
        Me.Font = New System.Drawing.Font("Arial", 8.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Location = New System.Drawing.Point(4, 23)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmMain"
        Me.RightToLeft = System.Windows.Forms.RightToLeft.No
        Me.Text = "USB File Transfer"
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents cmbDevice As System.Windows.Forms.ComboBox
    Public WithEvents CommonDialog1Open As System.Windows.Forms.OpenFileDialog
    Public WithEvents cmdUpdateDeviceList As System.Windows.Forms.Button
    Public WithEvents cmdClose As System.Windows.Forms.Button
    Friend WithEvents cmdCreateExcelFile As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents Label1 As System.Windows.Forms.Label
#End Region

End Class
