Imports System.IO
Imports System.IO.Compression
Imports System.ComponentModel
Imports Newtonsoft.Json.Linq
Imports Newtonsoft.Json
Imports System.Net.Http
Imports System.Net.Http.Headers

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class FormSync
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally makes the base form release its window handle and controls even if disposing
        ' the components throws.
        Try
            ' Managed components are disposed only on an explicit Dispose, never from the
            ' finalizer, where disposing is False.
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(FormSync))
        Me.txt_client_Id = New System.Windows.Forms.TextBox()
        Me.Lbl_Progress = New System.Windows.Forms.Label()
        Me.ProgressBar1 = New System.Windows.Forms.ProgressBar()
        Me.BackgroundWorker1 = New System.ComponentModel.BackgroundWorker()
        Me.ProgressBar2 = New System.Windows.Forms.ProgressBar()
        Me.Btn_Sync = New System.Windows.Forms.Button()
        Me.cmb_final_year = New System.Windows.Forms.ComboBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.ToolTip1 = New System.Windows.Forms.ToolTip(Me.components)
        Me.Label2 = New System.Windows.Forms.Label()
        Me.Label3 = New System.Windows.Forms.Label()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'txt_client_Id
        '
        Me.txt_client_Id.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.txt_client_Id.Enabled = False
        Me.txt_client_Id.Font = New System.Drawing.Font("Microsoft New Tai Lue", 11.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.txt_client_Id.Location = New System.Drawing.Point(123, 12)
        Me.txt_client_Id.Name = "txt_client_Id"
        Me.txt_client_Id.Size = New System.Drawing.Size(95, 27)
        Me.txt_client_Id.TabIndex = 25
        Me.txt_client_Id.TextAlign = System.Windows.Forms.HorizontalAlignment.Center
        '
        'Lbl_Progress
        '
        Me.Lbl_Progress.AutoSize = True
        Me.Lbl_Progress.Font = New System.Drawing.Font("Lucida Sans", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Lbl_Progress.ForeColor = System.Drawing.Color.Black
        Me.Lbl_Progress.Location = New System.Drawing.Point(6, 120)
        Me.Lbl_Progress.Name = "Lbl_Progress"
        Me.Lbl_Progress.Size = New System.Drawing.Size(253, 14)
        Me.Lbl_Progress.TabIndex = 21
        Me.Lbl_Progress.Text = "Note:- If Internet Connected Then Hit To Start"
        '
        'ProgressBar1
        '
        Me.ProgressBar1.Location = New System.Drawing.Point(4, 72)
        Me.ProgressBar1.Name = "ProgressBar1"
        Me.ProgressBar1.Size = New System.Drawing.Size(512, 33)
        Me.ProgressBar1.TabIndex = 20
        '
        'ProgressBar2
        '
        Me.ProgressBar2.Location = New System.Drawing.Point(6, 97)
        Me.ProgressBar2.Name = "ProgressBar2"
        Me.ProgressBar2.Size = New System.Drawing.Size(508, 12)
        Me.ProgressBar2.TabIndex = 26
        '
        'Btn_Sync
        '
        Me.Btn_Sync.BackColor = System.Drawing.Color.Transparent
        Me.Btn_Sync.BackgroundImageLayout = System.Windows.Forms.ImageLayout.Zoom
        Me.Btn_Sync.Font = New System.Drawing.Font("Tahoma", 9.75!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Btn_Sync.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Btn_Sync.ImageAlign = System.Drawing.ContentAlignment.TopCenter
        Me.Btn_Sync.Location = New System.Drawing.Point(351, 109)
        Me.Btn_Sync.Name = "Btn_Sync"
        Me.Btn_Sync.Size = New System.Drawing.Size(164, 31)
        Me.Btn_Sync.TabIndex = 22
        Me.Btn_Sync.Text = "Sync Online / Update"
        Me.Btn_Sync.UseVisualStyleBackColor = False
        '
        'cmb_final_year
        '
        Me.cmb_final_year.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cmb_final_year.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.cmb_final_year.FormattingEnabled = True
        Me.cmb_final_year.Items.AddRange(New Object() {"Recent", "Last"})
        Me.cmb_final_year.Location = New System.Drawing.Point(3, 12)
        Me.cmb_final_year.Name = "cmb_final_year"
        Me.cmb_final_year.Size = New System.Drawing.Size(117, 26)
        Me.cmb_final_year.TabIndex = 27
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.cmb_final_year)
        Me.GroupBox1.Controls.Add(Me.txt_client_Id)
        Me.GroupBox1.Font = New System.Drawing.Font("Calibri", 11.25!)
        Me.GroupBox1.Location = New System.Drawing.Point(291, -7)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(221, 43)
        Me.GroupBox1.TabIndex = 28
        Me.GroupBox1.TabStop = False
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Microsoft Tai Le", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.Maroon
        Me.Label1.Location = New System.Drawing.Point(7, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(243, 52)
        Me.Label1.TabIndex = 29
        Me.Label1.Text = "Create File And Upload Data Online For Apps.."
        '
        'Label2
        '
        Me.Label2.BackColor = System.Drawing.Color.Green
        Me.Label2.Font = New System.Drawing.Font("Microsoft Tai Le", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.Color.Honeydew
        Me.Label2.Location = New System.Drawing.Point(368, 38)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(142, 15)
        Me.Label2.TabIndex = 30
        Me.Label2.Text = "End To End Encrypted"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'Label3
        '
        Me.Label3.BackColor = System.Drawing.Color.LightCoral
        Me.Label3.Font = New System.Drawing.Font("Microsoft Tai Le", 9.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label3.ForeColor = System.Drawing.SystemColors.ActiveCaptionText
        Me.Label3.Location = New System.Drawing.Point(351, 55)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(160, 15)
        Me.Label3.TabIndex = 31
        Me.Label3.Text = "Auto Sync In 180 Mins"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopCenter
        '
        'FormSync
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.AutoSizeMode = System.Windows.Forms.AutoSizeMode.GrowAndShrink
        Me.BackColor = System.Drawing.SystemColors.GradientActiveCaption
        Me.ClientSize = New System.Drawing.Size(517, 145)
        Me.Controls.Add(Me.Label3)
        Me.Controls.Add(Me.Label2)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.Btn_Sync)
        Me.Controls.Add(Me.Lbl_Progress)
        Me.Controls.Add(Me.ProgressBar1)
        Me.Controls.Add(Me.ProgressBar2)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FormSync"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Online Data Synchronization"
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents txt_client_Id As TextBox
    Friend WithEvents Lbl_Progress As Label
    Friend WithEvents ProgressBar1 As ProgressBar
    ''' <summary>
    ''' This worker is not added to components, so the Dispose override does not dispose it.
    ''' </summary>
    Friend WithEvents BackgroundWorker1 As System.ComponentModel.BackgroundWorker
    Friend WithEvents ProgressBar2 As ProgressBar
    Friend WithEvents Btn_Sync As Button
    Friend WithEvents cmb_final_year As ComboBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents Label1 As Label
    ''' <summary>
    ''' ToolTip1 is built with Me.components, so the Dispose override releases it.
    ''' </summary>
    Friend WithEvents ToolTip1 As ToolTip
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label

    Dim AutoSync As Boolean
    Dim SlYear, EndReportDate As String
    '------------------------------------------
    '----------------CREATEVIEWNAME------------
    '------------------------------------------

End Class
