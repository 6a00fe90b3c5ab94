<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FrmAssist
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FrmAssist))
        Me.NotifyIcon1 = New System.Windows.Forms.NotifyIcon(Me.components)
        Me.cms = New System.Windows.Forms.ContextMenuStrip(Me.components)
        Me.MenuItem0 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem1 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem2 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem3 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem4 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem5 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem6 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem7 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem8 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem9 = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem10 = New System.Windows.Forms.ToolStripMenuItem()
        Me.exitMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.MenuItem11 = New System.Windows.Forms.ToolStripMenuItem()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.Pic_Brand = New System.Windows.Forms.PictureBox()
        Me.Timer1 = New System.Windows.Forms.Timer(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.cms.SuspendLayout()
        CType(Me.Pic_Brand, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'NotifyIcon1
        '
        Me.NotifyIcon1.Icon = CType(resources.GetObject("NotifyIcon1.Icon"), System.Drawing.Icon)
        Me.NotifyIcon1.Text = "NotifyIcon1"
        Me.NotifyIcon1.Visible = True
        '
        'cms
        '
        Me.cms.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MenuItem0, Me.MenuItem1, Me.MenuItem2, Me.MenuItem3, Me.MenuItem4, Me.MenuItem5, Me.MenuItem6, Me.MenuItem7, Me.MenuItem8, Me.MenuItem9, Me.MenuItem10, Me.exitMenuItem, Me.MenuItem11})
        Me.cms.Name = "cms"
        Me.cms.ShowCheckMargin = True
        Me.cms.ShowImageMargin = False
        Me.cms.Size = New System.Drawing.Size(258, 290)
        '
        'MenuItem0
        '
        Me.MenuItem0.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuItem0.ForeColor = System.Drawing.SystemColors.InfoText
        Me.MenuItem0.Name = "MenuItem0"
        Me.MenuItem0.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem0.Text = "Open Application"
        '
        'MenuItem1
        '
        Me.MenuItem1.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuItem1.ForeColor = System.Drawing.Color.DarkGreen
        Me.MenuItem1.Name = "MenuItem1"
        Me.MenuItem1.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem1.Text = "Start Sync Current Year"
        '
        'MenuItem2
        '
        Me.MenuItem2.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MenuItem2.ForeColor = System.Drawing.Color.DarkViolet
        Me.MenuItem2.Name = "MenuItem2"
        Me.MenuItem2.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem2.Text = "Start Sync Last Year"
        '
        'MenuItem3
        '
        Me.MenuItem3.Font = New System.Drawing.Font("Segoe UI", 9.0!)
        Me.MenuItem3.Name = "MenuItem3"
        Me.MenuItem3.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem3.Text = "Create Shortcut In Dasktop "
        '
        'MenuItem4
        '
        Me.MenuItem4.Name = "MenuItem4"
        Me.MenuItem4.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem4.Text = "Enable Interval In180 Minutes"
        '
        'MenuItem5
        '
        Me.MenuItem5.Name = "MenuItem5"
        Me.MenuItem5.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem5.Text = "Run At Windows Startup"
        '
        'MenuItem6
        '
        Me.MenuItem6.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MenuItem6.ForeColor = System.Drawing.SystemColors.Desktop
        Me.MenuItem6.Name = "MenuItem6"
        Me.MenuItem6.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem6.Text = "Settings..."
        '
        'MenuItem7
        '
        Me.MenuItem7.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MenuItem7.ForeColor = System.Drawing.Color.Navy
        Me.MenuItem7.Name = "MenuItem7"
        Me.MenuItem7.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem7.Text = "Sucess Details . ."
        '
        'MenuItem8
        '
        Me.MenuItem8.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.MenuItem8.ForeColor = System.Drawing.Color.Crimson
        Me.MenuItem8.Name = "MenuItem8"
        Me.MenuItem8.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem8.Text = "Error Details . ."
        '
        'MenuItem9
        '
        Me.MenuItem9.Name = "MenuItem9"
        Me.MenuItem9.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem9.Text = "Help Menu"
        '
        'MenuItem10
        '
        Me.MenuItem10.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuItem10.ForeColor = System.Drawing.SystemColors.Highlight
        Me.MenuItem10.Name = "MenuItem10"
        Me.MenuItem10.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem10.Text = "Download Application"
        '
        'exitMenuItem
        '
        Me.exitMenuItem.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold)
        Me.exitMenuItem.ForeColor = System.Drawing.Color.Maroon
        Me.exitMenuItem.Name = "exitMenuItem"
        Me.exitMenuItem.Size = New System.Drawing.Size(257, 22)
        Me.exitMenuItem.Text = "Exit"
        '
        'MenuItem11
        '
        Me.MenuItem11.Font = New System.Drawing.Font("Segoe UI", 9.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.MenuItem11.ForeColor = System.Drawing.Color.Red
        Me.MenuItem11.Name = "MenuItem11"
        Me.MenuItem11.Size = New System.Drawing.Size(257, 22)
        Me.MenuItem11.Text = "Entry Data On Server And Export"
        '
        'Label1
        '
        Me.Label1.BackColor = System.Drawing.Color.Cornsilk
        Me.Label1.Font = New System.Drawing.Font("Trebuchet MS", 11.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(90, -1)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(260, 203)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Select Folder Location eWay/eInvoice Json File"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'Pic_Brand
        '
        Me.Pic_Brand.BackColor = System.Drawing.Color.Transparent
        Me.Pic_Brand.ErrorImage = CType(resources.GetObject("Pic_Brand.ErrorImage"), System.Drawing.Image)
        Me.Pic_Brand.Image = CType(resources.GetObject("Pic_Brand.Image"), System.Drawing.Image)
        Me.Pic_Brand.Location = New System.Drawing.Point(9, 57)
        Me.Pic_Brand.Name = "Pic_Brand"
        Me.Pic_Brand.Size = New System.Drawing.Size(70, 71)
        Me.Pic_Brand.SizeMode = System.Windows.Forms.PictureBoxSizeMode.Zoom
        Me.Pic_Brand.TabIndex = 29
        Me.Pic_Brand.TabStop = False
        '
        'Timer1
        '
        Me.Timer1.Interval = 1
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Cornsilk
        Me.Label2.Font = New System.Drawing.Font("Trebuchet MS", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.Location = New System.Drawing.Point(8, 9)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(74, 42)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "Online User Details"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.MiddleCenter
        '
        'FrmAssist
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoValidate = System.Windows.Forms.AutoValidate.[Disable]
        Me.BackColor = System.Drawing.Color.Bisque
        Me.ClientSize = New System.Drawing.Size(350, 199)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Pic_Brand)
        Me.Controls.Add(Me.Label1)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FrmAssist"
        Me.Text = "Assistant Help"
        Me.cms.ResumeLayout(False)
        CType(Me.Pic_Brand, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents NotifyIcon1 As NotifyIcon
    Friend WithEvents cms As ContextMenuStrip
    Friend WithEvents MenuItem6 As ToolStripMenuItem
    Friend WithEvents MenuItem4 As ToolStripMenuItem
    Friend WithEvents MenuItem5 As ToolStripMenuItem
    Friend WithEvents exitMenuItem As ToolStripMenuItem
    Friend WithEvents MenuItem3 As ToolStripMenuItem
    Friend WithEvents MenuItem9 As ToolStripMenuItem
    Friend WithEvents Label1 As Label
    Private WithEvents Pic_Brand As PictureBox
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label2 As Label
    Friend WithEvents MenuItem8 As ToolStripMenuItem
    Friend WithEvents MenuItem2 As ToolStripMenuItem
    Friend WithEvents MenuItem7 As ToolStripMenuItem
    Friend WithEvents MenuItem1 As ToolStripMenuItem
    Friend WithEvents MenuItem0 As ToolStripMenuItem
    Friend WithEvents MenuItem10 As ToolStripMenuItem
    Friend WithEvents MenuItem11 As ToolStripMenuItem
End Class
