<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class FormMain
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Me.OpenFileDialog1 = New System.Windows.Forms.OpenFileDialog()
        Me.Timer3 = New System.Windows.Forms.Timer(Me.components)
        Me.IPbyte3 = New System.Windows.Forms.NumericUpDown()
        Me.IPbyte2 = New System.Windows.Forms.NumericUpDown()
        Me.IPbyte1 = New System.Windows.Forms.NumericUpDown()
        Me.IPbyte0 = New System.Windows.Forms.NumericUpDown()
        Me.dec2 = New System.Windows.Forms.Label()
        Me.dec1 = New System.Windows.Forms.Label()
        Me.dec0 = New System.Windows.Forms.Label()
        Me.OnlineStatus = New System.Windows.Forms.TextBox()
        Me.Connect = New System.Windows.Forms.Button()
        Me.Panel1 = New System.Windows.Forms.Panel()
        Me.ModuleType = New System.Windows.Forms.TextBox()
        Me.IPaddressLbl = New System.Windows.Forms.Label()
        Me.NodeVal = New System.Windows.Forms.Label()
        Me.Node = New System.Windows.Forms.Label()
        Me.setIDbtn = New System.Windows.Forms.Button()
        Me.NewNodeVal = New System.Windows.Forms.NumericUpDown()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.NewIPbyte0 = New System.Windows.Forms.NumericUpDown()
        Me.NewIPbyte1 = New System.Windows.Forms.NumericUpDown()
        Me.NewIPbyte2 = New System.Windows.Forms.NumericUpDown()
        Me.NewIPbyte3 = New System.Windows.Forms.NumericUpDown()
        Me.setIPbtn = New System.Windows.Forms.Button()
        Me.FileUploadBtn = New System.Windows.Forms.Button()
        Me.FileName = New System.Windows.Forms.TextBox()
        Me.SendFileBtn = New System.Windows.Forms.Button()
        Me.FileSendProgress = New System.Windows.Forms.ProgressBar()
        Me.NewNodeIDLbl = New System.Windows.Forms.Label()
        Me.NewIPAddLbl = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        CType(Me.IPbyte3, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IPbyte2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IPbyte1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.IPbyte0, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.Panel1.SuspendLayout()
        CType(Me.NewNodeVal, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewIPbyte0, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewIPbyte1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewIPbyte2, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.NewIPbyte3, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'OpenFileDialog1
        '
        Me.OpenFileDialog1.FileName = "OpenFileDialog1"
        '
        'Timer3
        '
        Me.Timer3.Interval = 200
        '
        'IPbyte3
        '
        Me.IPbyte3.Location = New System.Drawing.Point(165, 12)
        Me.IPbyte3.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.IPbyte3.Name = "IPbyte3"
        Me.IPbyte3.Size = New System.Drawing.Size(44, 24)
        Me.IPbyte3.TabIndex = 1
        Me.IPbyte3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IPbyte3.Value = New Decimal(New Integer() {192, 0, 0, 0})
        '
        'IPbyte2
        '
        Me.IPbyte2.Location = New System.Drawing.Point(229, 12)
        Me.IPbyte2.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.IPbyte2.Name = "IPbyte2"
        Me.IPbyte2.Size = New System.Drawing.Size(44, 24)
        Me.IPbyte2.TabIndex = 2
        Me.IPbyte2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IPbyte2.Value = New Decimal(New Integer() {168, 0, 0, 0})
        '
        'IPbyte1
        '
        Me.IPbyte1.Location = New System.Drawing.Point(296, 12)
        Me.IPbyte1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.IPbyte1.Name = "IPbyte1"
        Me.IPbyte1.Size = New System.Drawing.Size(44, 24)
        Me.IPbyte1.TabIndex = 3
        Me.IPbyte1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IPbyte1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'IPbyte0
        '
        Me.IPbyte0.Location = New System.Drawing.Point(363, 12)
        Me.IPbyte0.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.IPbyte0.Name = "IPbyte0"
        Me.IPbyte0.Size = New System.Drawing.Size(44, 24)
        Me.IPbyte0.TabIndex = 4
        Me.IPbyte0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.IPbyte0.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'dec2
        '
        Me.dec2.AutoSize = True
        Me.dec2.Location = New System.Drawing.Point(212, 20)
        Me.dec2.Name = "dec2"
        Me.dec2.Size = New System.Drawing.Size(11, 16)
        Me.dec2.TabIndex = 5
        Me.dec2.Text = "."
        '
        'dec1
        '
        Me.dec1.AutoSize = True
        Me.dec1.Location = New System.Drawing.Point(279, 20)
        Me.dec1.Name = "dec1"
        Me.dec1.Size = New System.Drawing.Size(11, 16)
        Me.dec1.TabIndex = 6
        Me.dec1.Text = "."
        '
        'dec0
        '
        Me.dec0.AutoSize = True
        Me.dec0.Location = New System.Drawing.Point(346, 20)
        Me.dec0.Name = "dec0"
        Me.dec0.Size = New System.Drawing.Size(11, 16)
        Me.dec0.TabIndex = 7
        Me.dec0.Text = "."
        '
        'OnlineStatus
        '
        Me.OnlineStatus.BackColor = System.Drawing.Color.LightGray
        Me.OnlineStatus.Location = New System.Drawing.Point(425, 11)
        Me.OnlineStatus.Name = "OnlineStatus"
        Me.OnlineStatus.Size = New System.Drawing.Size(49, 24)
        Me.OnlineStatus.TabIndex = 8
        Me.OnlineStatus.Text = "Offline"
        Me.OnlineStatus.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Connect
        '
        Me.Connect.Location = New System.Drawing.Point(573, 11)
        Me.Connect.Name = "Connect"
        Me.Connect.Size = New System.Drawing.Size(71, 23)
        Me.Connect.TabIndex = 9
        Me.Connect.Text = "Connect"
        Me.Connect.UseVisualStyleBackColor = True
        '
        'Panel1
        '
        Me.Panel1.Controls.Add(Me.ModuleType)
        Me.Panel1.Controls.Add(Me.IPaddressLbl)
        Me.Panel1.Controls.Add(Me.NodeVal)
        Me.Panel1.Controls.Add(Me.Node)
        Me.Panel1.Controls.Add(Me.Connect)
        Me.Panel1.Controls.Add(Me.OnlineStatus)
        Me.Panel1.Controls.Add(Me.dec0)
        Me.Panel1.Controls.Add(Me.dec1)
        Me.Panel1.Controls.Add(Me.dec2)
        Me.Panel1.Controls.Add(Me.IPbyte0)
        Me.Panel1.Controls.Add(Me.IPbyte1)
        Me.Panel1.Controls.Add(Me.IPbyte2)
        Me.Panel1.Controls.Add(Me.IPbyte3)
        Me.Panel1.Location = New System.Drawing.Point(9, 13)
        Me.Panel1.Name = "Panel1"
        Me.Panel1.Size = New System.Drawing.Size(663, 72)
        Me.Panel1.TabIndex = 10
        '
        'ModuleType
        '
        Me.ModuleType.BackColor = System.Drawing.SystemColors.ScrollBar
        Me.ModuleType.Location = New System.Drawing.Point(425, 41)
        Me.ModuleType.Name = "ModuleType"
        Me.ModuleType.Size = New System.Drawing.Size(219, 24)
        Me.ModuleType.TabIndex = 31
        '
        'IPaddressLbl
        '
        Me.IPaddressLbl.AutoSize = True
        Me.IPaddressLbl.BackColor = System.Drawing.Color.FloralWhite
        Me.IPaddressLbl.Location = New System.Drawing.Point(10, 15)
        Me.IPaddressLbl.Name = "IPaddressLbl"
        Me.IPaddressLbl.Size = New System.Drawing.Size(70, 16)
        Me.IPaddressLbl.TabIndex = 28
        Me.IPaddressLbl.Text = "IP Address:"
        '
        'NodeVal
        '
        Me.NodeVal.AutoSize = True
        Me.NodeVal.Location = New System.Drawing.Point(534, 15)
        Me.NodeVal.Name = "NodeVal"
        Me.NodeVal.Size = New System.Drawing.Size(15, 16)
        Me.NodeVal.TabIndex = 11
        Me.NodeVal.Text = "0"
        '
        'Node
        '
        Me.Node.AutoSize = True
        Me.Node.Location = New System.Drawing.Point(487, 15)
        Me.Node.Name = "Node"
        Me.Node.Size = New System.Drawing.Size(41, 16)
        Me.Node.TabIndex = 10
        Me.Node.Text = "Node:"
        '
        'setIDbtn
        '
        Me.setIDbtn.Location = New System.Drawing.Point(582, 94)
        Me.setIDbtn.Name = "setIDbtn"
        Me.setIDbtn.Size = New System.Drawing.Size(41, 25)
        Me.setIDbtn.TabIndex = 11
        Me.setIDbtn.Text = "Set"
        Me.setIDbtn.UseVisualStyleBackColor = True
        '
        'NewNodeVal
        '
        Me.NewNodeVal.Location = New System.Drawing.Point(516, 95)
        Me.NewNodeVal.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NewNodeVal.Name = "NewNodeVal"
        Me.NewNodeVal.Size = New System.Drawing.Size(44, 24)
        Me.NewNodeVal.TabIndex = 13
        Me.NewNodeVal.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NewNodeVal.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(499, 139)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(11, 16)
        Me.Label1.TabIndex = 20
        Me.Label1.Text = "."
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(432, 139)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(11, 16)
        Me.Label2.TabIndex = 19
        Me.Label2.Text = "."
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(365, 139)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(11, 16)
        Me.Label3.TabIndex = 18
        Me.Label3.Text = "."
        '
        'NewIPbyte0
        '
        Me.NewIPbyte0.Location = New System.Drawing.Point(516, 131)
        Me.NewIPbyte0.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NewIPbyte0.Name = "NewIPbyte0"
        Me.NewIPbyte0.Size = New System.Drawing.Size(44, 24)
        Me.NewIPbyte0.TabIndex = 17
        Me.NewIPbyte0.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NewIPbyte0.Value = New Decimal(New Integer() {5, 0, 0, 0})
        '
        'NewIPbyte1
        '
        Me.NewIPbyte1.Location = New System.Drawing.Point(449, 131)
        Me.NewIPbyte1.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NewIPbyte1.Name = "NewIPbyte1"
        Me.NewIPbyte1.Size = New System.Drawing.Size(44, 24)
        Me.NewIPbyte1.TabIndex = 16
        Me.NewIPbyte1.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NewIPbyte1.Value = New Decimal(New Integer() {1, 0, 0, 0})
        '
        'NewIPbyte2
        '
        Me.NewIPbyte2.Location = New System.Drawing.Point(382, 131)
        Me.NewIPbyte2.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NewIPbyte2.Name = "NewIPbyte2"
        Me.NewIPbyte2.Size = New System.Drawing.Size(44, 24)
        Me.NewIPbyte2.TabIndex = 15
        Me.NewIPbyte2.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NewIPbyte2.Value = New Decimal(New Integer() {168, 0, 0, 0})
        '
        'NewIPbyte3
        '
        Me.NewIPbyte3.Location = New System.Drawing.Point(318, 131)
        Me.NewIPbyte3.Maximum = New Decimal(New Integer() {255, 0, 0, 0})
        Me.NewIPbyte3.Name = "NewIPbyte3"
        Me.NewIPbyte3.Size = New System.Drawing.Size(44, 24)
        Me.NewIPbyte3.TabIndex = 14
        Me.NewIPbyte3.TextAlign = System.Windows.Forms.HorizontalAlignment.Right
        Me.NewIPbyte3.Value = New Decimal(New Integer() {192, 0, 0, 0})
        '
        'setIPbtn
        '
        Me.setIPbtn.Location = New System.Drawing.Point(583, 131)
        Me.setIPbtn.Name = "setIPbtn"
        Me.setIPbtn.Size = New System.Drawing.Size(41, 25)
        Me.setIPbtn.TabIndex = 21
        Me.setIPbtn.Text = "Set"
        Me.setIPbtn.UseVisualStyleBackColor = True
        '
        'FileUploadBtn
        '
        Me.FileUploadBtn.Location = New System.Drawing.Point(22, 167)
        Me.FileUploadBtn.Name = "FileUploadBtn"
        Me.FileUploadBtn.Size = New System.Drawing.Size(116, 29)
        Me.FileUploadBtn.TabIndex = 23
        Me.FileUploadBtn.Text = "Upload CO5 File"
        Me.FileUploadBtn.UseVisualStyleBackColor = True
        '
        'FileName
        '
        Me.FileName.Location = New System.Drawing.Point(174, 172)
        Me.FileName.Name = "FileName"
        Me.FileName.Size = New System.Drawing.Size(384, 24)
        Me.FileName.TabIndex = 24
        Me.FileName.Text = "FileName"
        Me.FileName.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'SendFileBtn
        '
        Me.SendFileBtn.Location = New System.Drawing.Point(583, 170)
        Me.SendFileBtn.Name = "SendFileBtn"
        Me.SendFileBtn.Size = New System.Drawing.Size(70, 23)
        Me.SendFileBtn.TabIndex = 25
        Me.SendFileBtn.Text = "Send"
        Me.SendFileBtn.UseVisualStyleBackColor = True
        '
        'FileSendProgress
        '
        Me.FileSendProgress.Location = New System.Drawing.Point(174, 209)
        Me.FileSendProgress.Name = "FileSendProgress"
        Me.FileSendProgress.Size = New System.Drawing.Size(384, 24)
        Me.FileSendProgress.Step = 1
        Me.FileSendProgress.Style = System.Windows.Forms.ProgressBarStyle.Continuous
        Me.FileSendProgress.TabIndex = 26
        '
        'NewNodeIDLbl
        '
        Me.NewNodeIDLbl.AutoSize = True
        Me.NewNodeIDLbl.BackColor = System.Drawing.Color.FloralWhite
        Me.NewNodeIDLbl.Location = New System.Drawing.Point(409, 98)
        Me.NewNodeIDLbl.Name = "NewNodeIDLbl"
        Me.NewNodeIDLbl.Size = New System.Drawing.Size(84, 16)
        Me.NewNodeIDLbl.TabIndex = 28
        Me.NewNodeIDLbl.Text = "New Node ID:"
        '
        'NewIPAddLbl
        '
        Me.NewIPAddLbl.AutoSize = True
        Me.NewIPAddLbl.BackColor = System.Drawing.Color.FloralWhite
        Me.NewIPAddLbl.Location = New System.Drawing.Point(215, 133)
        Me.NewIPAddLbl.Name = "NewIPAddLbl"
        Me.NewIPAddLbl.Size = New System.Drawing.Size(98, 16)
        Me.NewIPAddLbl.TabIndex = 29
        Me.NewIPAddLbl.Text = "New IP Address:"
        '
        'TextBox1
        '
        Me.TextBox1.AcceptsReturn = True
        Me.TextBox1.Location = New System.Drawing.Point(176, 253)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.ReadOnly = True
        Me.TextBox1.Size = New System.Drawing.Size(384, 24)
        Me.TextBox1.TabIndex = 30
        Me.TextBox1.Visible = False
        '
        'FormMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(7.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.ClientSize = New System.Drawing.Size(684, 255)
        Me.Controls.Add(Me.TextBox1)
        Me.Controls.Add(Me.NewIPAddLbl)
        Me.Controls.Add(Me.NewNodeIDLbl)
        Me.Controls.Add(Me.FileSendProgress)
        Me.Controls.Add(Me.SendFileBtn)
        Me.Controls.Add(Me.FileName)
        Me.Controls.Add(Me.FileUploadBtn)
        Me.Controls.Add(Me.setIPbtn)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.NewIPbyte0)
        Me.Controls.Add(Me.NewIPbyte1)
        Me.Controls.Add(Me.NewIPbyte2)
        Me.Controls.Add(Me.NewIPbyte3)
        Me.Controls.Add(Me.NewNodeVal)
        Me.Controls.Add(Me.setIDbtn)
        Me.Controls.Add(Me.Panel1)
        Me.Font = New System.Drawing.Font("Arial Unicode MS", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Margin = New System.Windows.Forms.Padding(3, 4, 3, 4)
        Me.Name = "FormMain"
        CType(Me.IPbyte3, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IPbyte2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IPbyte1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.IPbyte0, System.ComponentModel.ISupportInitialize).EndInit()
        Me.Panel1.ResumeLayout(False)
        Me.Panel1.PerformLayout()
        CType(Me.NewNodeVal, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewIPbyte0, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewIPbyte1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewIPbyte2, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.NewIPbyte3, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents OpenFileDialog1 As System.Windows.Forms.OpenFileDialog
    Friend WithEvents Timer3 As System.Windows.Forms.Timer
    Friend WithEvents IPbyte3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents IPbyte2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents IPbyte1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents IPbyte0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents dec2 As System.Windows.Forms.Label
    Friend WithEvents dec1 As System.Windows.Forms.Label
    Friend WithEvents dec0 As System.Windows.Forms.Label
    Friend WithEvents OnlineStatus As System.Windows.Forms.TextBox
    Friend WithEvents Connect As System.Windows.Forms.Button
    Friend WithEvents Panel1 As System.Windows.Forms.Panel
    Friend WithEvents NodeVal As System.Windows.Forms.Label
    Friend WithEvents Node As System.Windows.Forms.Label
    Friend WithEvents setIDbtn As System.Windows.Forms.Button
    Friend WithEvents NewNodeVal As System.Windows.Forms.NumericUpDown
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents NewIPbyte0 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NewIPbyte1 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NewIPbyte2 As System.Windows.Forms.NumericUpDown
    Friend WithEvents NewIPbyte3 As System.Windows.Forms.NumericUpDown
    Friend WithEvents setIPbtn As System.Windows.Forms.Button
    Friend WithEvents FileUploadBtn As System.Windows.Forms.Button
    Friend WithEvents FileName As System.Windows.Forms.TextBox
    Friend WithEvents SendFileBtn As System.Windows.Forms.Button
    Friend WithEvents FileSendProgress As System.Windows.Forms.ProgressBar
    Friend WithEvents IPaddressLbl As System.Windows.Forms.Label
    Friend WithEvents NewNodeIDLbl As System.Windows.Forms.Label
    Friend WithEvents NewIPAddLbl As System.Windows.Forms.Label
    Friend WithEvents TextBox1 As System.Windows.Forms.TextBox
    Friend WithEvents ModuleType As System.Windows.Forms.TextBox

End Class
