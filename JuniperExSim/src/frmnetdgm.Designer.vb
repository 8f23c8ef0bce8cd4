<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmnetdgm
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmnetdgm))
        Me.TableLayoutPanel1 = New System.Windows.Forms.TableLayoutPanel()
        Me.panelnetdgm = New System.Windows.Forms.Panel()
        Me.picnetdgm = New System.Windows.Forms.PictureBox()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.TableLayoutPanel2 = New System.Windows.Forms.TableLayoutPanel()
        Me.txtNetDesc = New System.Windows.Forms.RichTextBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TableLayoutPanel3 = New System.Windows.Forms.TableLayoutPanel()
        Me.lbldevconfdetails = New System.Windows.Forms.Label()
        Me.lblseldev = New System.Windows.Forms.Label()
        Me.CboDevicelist = New System.Windows.Forms.ComboBox()
        Me.butselexit = New System.Windows.Forms.Button()
        Me.lstdevconfdet = New System.Windows.Forms.ListBox()
        Me.butclose = New System.Windows.Forms.Button()
        Me.TableLayoutPanel1.SuspendLayout()
        Me.panelnetdgm.SuspendLayout()
        CType(Me.picnetdgm, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.TableLayoutPanel2.SuspendLayout()
        Me.TableLayoutPanel3.SuspendLayout()
        Me.SuspendLayout()
        '
        'TableLayoutPanel1
        '
        Me.TableLayoutPanel1.ColumnCount = 2
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 193.0!))
        Me.TableLayoutPanel1.Controls.Add(Me.panelnetdgm, 0, 2)
        Me.TableLayoutPanel1.Controls.Add(Me.PictureBox1, 0, 0)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel2, 0, 1)
        Me.TableLayoutPanel1.Controls.Add(Me.TableLayoutPanel3, 1, 2)
        Me.TableLayoutPanel1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel1.Location = New System.Drawing.Point(0, 0)
        Me.TableLayoutPanel1.Name = "TableLayoutPanel1"
        Me.TableLayoutPanel1.RowCount = 3
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 110.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 59.0!))
        Me.TableLayoutPanel1.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel1.Size = New System.Drawing.Size(776, 537)
        Me.TableLayoutPanel1.TabIndex = 0
        '
        'panelnetdgm
        '
        Me.panelnetdgm.AutoScroll = True
        Me.panelnetdgm.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.panelnetdgm.Controls.Add(Me.picnetdgm)
        Me.panelnetdgm.Dock = System.Windows.Forms.DockStyle.Fill
        Me.panelnetdgm.Location = New System.Drawing.Point(3, 172)
        Me.panelnetdgm.Name = "panelnetdgm"
        Me.panelnetdgm.Size = New System.Drawing.Size(577, 362)
        Me.panelnetdgm.TabIndex = 2
        '
        'picnetdgm
        '
        Me.picnetdgm.Location = New System.Drawing.Point(35, 17)
        Me.picnetdgm.Name = "picnetdgm"
        Me.picnetdgm.Size = New System.Drawing.Size(256, 183)
        Me.picnetdgm.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picnetdgm.TabIndex = 0
        Me.picnetdgm.TabStop = False
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.SystemColors.Window
        Me.PictureBox1.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.TableLayoutPanel1.SetColumnSpan(Me.PictureBox1, 2)
        Me.PictureBox1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.PictureBox1.Image = CType(resources.GetObject("PictureBox1.Image"), System.Drawing.Image)
        Me.PictureBox1.Location = New System.Drawing.Point(3, 3)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(770, 104)
        Me.PictureBox1.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.PictureBox1.TabIndex = 0
        Me.PictureBox1.TabStop = False
        '
        'TableLayoutPanel2
        '
        Me.TableLayoutPanel2.ColumnCount = 2
        Me.TableLayoutPanel1.SetColumnSpan(Me.TableLayoutPanel2, 2)
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 18.30239!))
        Me.TableLayoutPanel2.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 81.69761!))
        Me.TableLayoutPanel2.Controls.Add(Me.txtNetDesc, 0, 0)
        Me.TableLayoutPanel2.Controls.Add(Me.Label1, 0, 0)
        Me.TableLayoutPanel2.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel2.Location = New System.Drawing.Point(3, 113)
        Me.TableLayoutPanel2.Name = "TableLayoutPanel2"
        Me.TableLayoutPanel2.RowCount = 1
        Me.TableLayoutPanel2.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.TableLayoutPanel2.Size = New System.Drawing.Size(770, 53)
        Me.TableLayoutPanel2.TabIndex = 1
        '
        'txtNetDesc
        '
        Me.txtNetDesc.BackColor = System.Drawing.SystemColors.Window
        Me.txtNetDesc.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txtNetDesc.Dock = System.Windows.Forms.DockStyle.Fill
        Me.txtNetDesc.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txtNetDesc.Location = New System.Drawing.Point(143, 3)
        Me.txtNetDesc.Name = "txtNetDesc"
        Me.txtNetDesc.ReadOnly = True
        Me.txtNetDesc.Size = New System.Drawing.Size(624, 47)
        Me.txtNetDesc.TabIndex = 3
        Me.txtNetDesc.Text = ""
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(3, 18)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(126, 16)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Network description:"
        '
        'TableLayoutPanel3
        '
        Me.TableLayoutPanel3.ColumnCount = 1
        Me.TableLayoutPanel3.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.TableLayoutPanel3.Controls.Add(Me.lbldevconfdetails, 0, 3)
        Me.TableLayoutPanel3.Controls.Add(Me.lblseldev, 0, 0)
        Me.TableLayoutPanel3.Controls.Add(Me.CboDevicelist, 0, 1)
        Me.TableLayoutPanel3.Controls.Add(Me.butselexit, 0, 2)
        Me.TableLayoutPanel3.Controls.Add(Me.lstdevconfdet, 0, 4)
        Me.TableLayoutPanel3.Controls.Add(Me.butclose, 0, 5)
        Me.TableLayoutPanel3.Dock = System.Windows.Forms.DockStyle.Fill
        Me.TableLayoutPanel3.Location = New System.Drawing.Point(586, 172)
        Me.TableLayoutPanel3.Name = "TableLayoutPanel3"
        Me.TableLayoutPanel3.RowCount = 6
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 30.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 27.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 210.0!))
        Me.TableLayoutPanel3.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 22.0!))
        Me.TableLayoutPanel3.Size = New System.Drawing.Size(187, 362)
        Me.TableLayoutPanel3.TabIndex = 3
        '
        'lbldevconfdetails
        '
        Me.lbldevconfdetails.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lbldevconfdetails.AutoSize = True
        Me.lbldevconfdetails.Font = New System.Drawing.Font("Arial", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lbldevconfdetails.Location = New System.Drawing.Point(3, 95)
        Me.lbldevconfdetails.Name = "lbldevconfdetails"
        Me.lbldevconfdetails.Size = New System.Drawing.Size(171, 16)
        Me.lbldevconfdetails.TabIndex = 4
        Me.lbldevconfdetails.Text = "Device Configuration details:"
        '
        'lblseldev
        '
        Me.lblseldev.Anchor = System.Windows.Forms.AnchorStyles.Left
        Me.lblseldev.AutoSize = True
        Me.lblseldev.Font = New System.Drawing.Font("Arial", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblseldev.Location = New System.Drawing.Point(3, 7)
        Me.lblseldev.Name = "lblseldev"
        Me.lblseldev.Size = New System.Drawing.Size(151, 15)
        Me.lblseldev.TabIndex = 1
        Me.lblseldev.Text = "Select Device to configure:"
        '
        'CboDevicelist
        '
        Me.CboDevicelist.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.CboDevicelist.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.CboDevicelist.FormattingEnabled = True
        Me.CboDevicelist.Location = New System.Drawing.Point(3, 33)
        Me.CboDevicelist.Name = "CboDevicelist"
        Me.CboDevicelist.Size = New System.Drawing.Size(181, 24)
        Me.CboDevicelist.TabIndex = 2
        '
        'butselexit
        '
        Me.butselexit.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butselexit.Location = New System.Drawing.Point(3, 63)
        Me.butselexit.Name = "butselexit"
        Me.butselexit.Size = New System.Drawing.Size(181, 24)
        Me.butselexit.TabIndex = 3
        Me.butselexit.Text = "Select && Exit"
        Me.butselexit.UseVisualStyleBackColor = True
        '
        'lstdevconfdet
        '
        Me.lstdevconfdet.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lstdevconfdet.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lstdevconfdet.FormattingEnabled = True
        Me.lstdevconfdet.ItemHeight = 16
        Me.lstdevconfdet.Location = New System.Drawing.Point(3, 120)
        Me.lstdevconfdet.Name = "lstdevconfdet"
        Me.lstdevconfdet.Size = New System.Drawing.Size(181, 204)
        Me.lstdevconfdet.TabIndex = 6
        '
        'butclose
        '
        Me.butclose.Anchor = System.Windows.Forms.AnchorStyles.Right
        Me.butclose.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.butclose.Location = New System.Drawing.Point(96, 331)
        Me.butclose.Name = "butclose"
        Me.butclose.Size = New System.Drawing.Size(88, 26)
        Me.butclose.TabIndex = 5
        Me.butclose.Text = "Close"
        Me.butclose.UseVisualStyleBackColor = True
        '
        'frmnetdgm
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.Snow
        Me.ClientSize = New System.Drawing.Size(776, 537)
        Me.Controls.Add(Me.TableLayoutPanel1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Name = "frmnetdgm"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Network Diagram"
        Me.TableLayoutPanel1.ResumeLayout(False)
        Me.TableLayoutPanel1.PerformLayout()
        Me.panelnetdgm.ResumeLayout(False)
        Me.panelnetdgm.PerformLayout()
        CType(Me.picnetdgm, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.TableLayoutPanel2.ResumeLayout(False)
        Me.TableLayoutPanel2.PerformLayout()
        Me.TableLayoutPanel3.ResumeLayout(False)
        Me.TableLayoutPanel3.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents TableLayoutPanel1 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents PictureBox1 As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel2 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents txtNetDesc As System.Windows.Forms.RichTextBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents panelnetdgm As System.Windows.Forms.Panel
    Friend WithEvents picnetdgm As System.Windows.Forms.PictureBox
    Friend WithEvents TableLayoutPanel3 As System.Windows.Forms.TableLayoutPanel
    Friend WithEvents lblseldev As System.Windows.Forms.Label
    Friend WithEvents CboDevicelist As System.Windows.Forms.ComboBox
    Friend WithEvents butselexit As System.Windows.Forms.Button
    Friend WithEvents lbldevconfdetails As System.Windows.Forms.Label
    Friend WithEvents butclose As System.Windows.Forms.Button
    Friend WithEvents lstdevconfdet As System.Windows.Forms.ListBox
End Class
