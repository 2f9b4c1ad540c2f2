<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Sequence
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(Sequence))
        Me.SplitContainer1 = New System.Windows.Forms.SplitContainer()
        Me.btnSequenceOff = New System.Windows.Forms.Button()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.btnSequence = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.OutletIndex = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OutletNumber = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.OutletName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.SequenceOrder = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.Controlled = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Delay = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.Label2 = New System.Windows.Forms.Label()
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SplitContainer1.Panel1.SuspendLayout()
        Me.SplitContainer1.Panel2.SuspendLayout()
        Me.SplitContainer1.SuspendLayout()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'SplitContainer1
        '
        Me.SplitContainer1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.SplitContainer1.FixedPanel = System.Windows.Forms.FixedPanel.Panel1
        Me.SplitContainer1.Location = New System.Drawing.Point(0, 0)
        Me.SplitContainer1.Name = "SplitContainer1"
        Me.SplitContainer1.Orientation = System.Windows.Forms.Orientation.Horizontal
        '
        'SplitContainer1.Panel1
        '
        Me.SplitContainer1.Panel1.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label2)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnSequenceOff)
        Me.SplitContainer1.Panel1.Controls.Add(Me.Label1)
        Me.SplitContainer1.Panel1.Controls.Add(Me.btnSequence)
        '
        'SplitContainer1.Panel2
        '
        Me.SplitContainer1.Panel2.Controls.Add(Me.DataGridView1)
        Me.SplitContainer1.Size = New System.Drawing.Size(758, 262)
        Me.SplitContainer1.SplitterDistance = 75
        Me.SplitContainer1.TabIndex = 0
        '
        'btnSequenceOff
        '
        Me.btnSequenceOff.Location = New System.Drawing.Point(633, 33)
        Me.btnSequenceOff.Name = "btnSequenceOff"
        Me.btnSequenceOff.Size = New System.Drawing.Size(113, 23)
        Me.btnSequenceOff.TabIndex = 2
        Me.btnSequenceOff.Text = "Sequence Off*"
        Me.btnSequenceOff.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label1.Location = New System.Drawing.Point(12, 9)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(184, 24)
        Me.Label1.TabIndex = 1
        Me.Label1.Text = "Outlet Sequencing"
        '
        'btnSequence
        '
        Me.btnSequence.Location = New System.Drawing.Point(633, 4)
        Me.btnSequence.Name = "btnSequence"
        Me.btnSequence.Size = New System.Drawing.Size(113, 23)
        Me.btnSequence.TabIndex = 0
        Me.btnSequence.Text = "Sequence On"
        Me.btnSequence.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.OutletIndex, Me.OutletNumber, Me.OutletName, Me.SequenceOrder, Me.Controlled, Me.Delay})
        Me.DataGridView1.Dock = System.Windows.Forms.DockStyle.Fill
        Me.DataGridView1.EditMode = System.Windows.Forms.DataGridViewEditMode.EditOnEnter
        Me.DataGridView1.Location = New System.Drawing.Point(0, 0)
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.Size = New System.Drawing.Size(758, 183)
        Me.DataGridView1.TabIndex = 0
        '
        'OutletIndex
        '
        Me.OutletIndex.DataPropertyName = "OutletIndex"
        Me.OutletIndex.HeaderText = "Index"
        Me.OutletIndex.Name = "OutletIndex"
        Me.OutletIndex.ReadOnly = True
        Me.OutletIndex.Visible = False
        '
        'OutletNumber
        '
        Me.OutletNumber.DataPropertyName = "OutletNumber"
        Me.OutletNumber.HeaderText = "OutletNumber"
        Me.OutletNumber.Name = "OutletNumber"
        Me.OutletNumber.ReadOnly = True
        '
        'OutletName
        '
        Me.OutletName.DataPropertyName = "OutletName"
        Me.OutletName.HeaderText = "Name"
        Me.OutletName.Name = "OutletName"
        Me.OutletName.ReadOnly = True
        '
        'SequenceOrder
        '
        Me.SequenceOrder.DataPropertyName = "SeqOrder"
        Me.SequenceOrder.HeaderText = "Sequence On Order"
        Me.SequenceOrder.Name = "SequenceOrder"
        Me.SequenceOrder.Resizable = System.Windows.Forms.DataGridViewTriState.[True]
        '
        'Controlled
        '
        Me.Controlled.DataPropertyName = "Controlled"
        Me.Controlled.HeaderText = "Controlled"
        Me.Controlled.Name = "Controlled"
        Me.Controlled.ReadOnly = True
        Me.Controlled.Visible = False
        '
        'Delay
        '
        Me.Delay.DataPropertyName = "Delay"
        Me.Delay.HeaderText = "Delay Between Next"
        Me.Delay.Name = "Delay"
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Font = New System.Drawing.Font("Microsoft Sans Serif", 9.0!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label2.ForeColor = System.Drawing.SystemColors.ControlLight
        Me.Label2.Location = New System.Drawing.Point(406, 56)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(340, 15)
        Me.Label2.TabIndex = 3
        Me.Label2.Text = "* Sequence Off executes in the reverse order of Sequence On"
        '
        'Sequence
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(758, 262)
        Me.Controls.Add(Me.SplitContainer1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "Sequence"
        Me.ShowInTaskbar = False
        Me.SizeGripStyle = System.Windows.Forms.SizeGripStyle.Hide
        Me.Text = "Sequence"
        Me.SplitContainer1.Panel1.ResumeLayout(False)
        Me.SplitContainer1.Panel1.PerformLayout()
        Me.SplitContainer1.Panel2.ResumeLayout(False)
        CType(Me.SplitContainer1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.SplitContainer1.ResumeLayout(False)
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents SplitContainer1 As System.Windows.Forms.SplitContainer
    Friend WithEvents DataGridView1 As System.Windows.Forms.DataGridView
    Friend WithEvents btnSequence As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents btnSequenceOff As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents OutletIndex As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OutletNumber As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents OutletName As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents SequenceOrder As System.Windows.Forms.DataGridViewComboBoxColumn
    Friend WithEvents Controlled As System.Windows.Forms.DataGridViewTextBoxColumn
    Friend WithEvents Delay As System.Windows.Forms.DataGridViewTextBoxColumn
End Class
