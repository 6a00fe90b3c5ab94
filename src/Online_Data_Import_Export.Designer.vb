<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Online_Data_Import_Export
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
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.Dgv1 = New System.Windows.Forms.DataGridView()
        Me.ComboType = New System.Windows.Forms.ComboBox()
        Me.combounit = New System.Windows.Forms.ComboBox()
        Me.combobook = New System.Windows.Forms.ComboBox()
        Me.lbl_Status = New System.Windows.Forms.Label()
        Me.TxtDbId = New System.Windows.Forms.TextBox()
        Me.Btn_Generate = New System.Windows.Forms.Button()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        CType(Me.Dgv1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'ComboType
        '
        Me.ComboType.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.ComboType.Items.AddRange(New Object() {"Slip Entry", "Sales", "Sales Order"})
        Me.ComboType.Location = New System.Drawing.Point(12, 12)
        Me.ComboType.Name = "ComboType"
        Me.ComboType.Size = New System.Drawing.Size(140, 21)
        Me.ComboType.TabIndex = 0
        '
        'combounit
        '
        Me.combounit.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combounit.Items.AddRange(New Object() {"Pcs", "Mtrs", "Kgs"})
        Me.combounit.Location = New System.Drawing.Point(158, 12)
        Me.combounit.Name = "combounit"
        Me.combounit.Size = New System.Drawing.Size(80, 21)
        Me.combounit.TabIndex = 1
        '
        'combobook
        '
        Me.combobook.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.combobook.Location = New System.Drawing.Point(244, 12)
        Me.combobook.Name = "combobook"
        Me.combobook.Size = New System.Drawing.Size(200, 21)
        Me.combobook.TabIndex = 2
        '
        'TxtDbId
        '
        Me.TxtDbId.Location = New System.Drawing.Point(450, 12)
        Me.TxtDbId.Name = "TxtDbId"
        Me.TxtDbId.Size = New System.Drawing.Size(70, 20)
        Me.TxtDbId.TabIndex = 3
        Me.TxtDbId.Text = "0"
        '
        'Btn_Generate
        '
        Me.Btn_Generate.Location = New System.Drawing.Point(526, 10)
        Me.Btn_Generate.Name = "Btn_Generate"
        Me.Btn_Generate.Size = New System.Drawing.Size(130, 25)
        Me.Btn_Generate.TabIndex = 4
        Me.Btn_Generate.Text = "Export To Evraro"
        '
        'lbl_Status
        '
        Me.lbl_Status.AutoSize = True
        Me.lbl_Status.Location = New System.Drawing.Point(662, 16)
        Me.lbl_Status.Name = "lbl_Status"
        Me.lbl_Status.Size = New System.Drawing.Size(0, 13)
        Me.lbl_Status.TabIndex = 5
        '
        'DataGridView1
        '
        Me.DataGridView1.Location = New System.Drawing.Point(12, 41)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(860, 300)
        Me.DataGridView1.TabIndex = 6
        '
        'Dgv1
        '
        Me.Dgv1.Location = New System.Drawing.Point(12, 347)
        Me.Dgv1.Name = "Dgv1"
        Me.Dgv1.Size = New System.Drawing.Size(860, 120)
        Me.Dgv1.TabIndex = 7
        '
        'Online_Data_Import_Export
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(884, 479)
        Me.Controls.Add(Me.Dgv1)
        Me.Controls.Add(Me.DataGridView1)
        Me.Controls.Add(Me.lbl_Status)
        Me.Controls.Add(Me.Btn_Generate)
        Me.Controls.Add(Me.TxtDbId)
        Me.Controls.Add(Me.combobook)
        Me.Controls.Add(Me.combounit)
        Me.Controls.Add(Me.ComboType)
        Me.Name = "Online_Data_Import_Export"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "Entry Data On Server And Export"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        CType(Me.Dgv1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub

    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents Dgv1 As System.Windows.Forms.DataGridView
    Friend WithEvents ComboType As System.Windows.Forms.ComboBox
    Friend WithEvents combounit As System.Windows.Forms.ComboBox
    Friend WithEvents combobook As System.Windows.Forms.ComboBox
    Friend WithEvents lbl_Status As System.Windows.Forms.Label
    Friend WithEvents Btn_Generate As System.Windows.Forms.Button
End Class
