<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmMain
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
        Me.btnDiscover = New System.Windows.Forms.Button()
        Me.btnSetIP = New System.Windows.Forms.Button()
        Me.btnSequence = New System.Windows.Forms.Button()
        Me.btnUPSSetIP = New System.Windows.Forms.Button()
        Me.btnControlTest = New System.Windows.Forms.Button()
        Me.btnUDPTest = New System.Windows.Forms.Button()
        Me.DataGridView1 = New System.Windows.Forms.DataGridView()
        Me.colName = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colMAC = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDHCP = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colIPAddress = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colSubnetMask = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colGateway = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colDNS = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.colHTTPPort = New System.Windows.Forms.DataGridViewTextBoxColumn()
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnDiscover
        '
        Me.btnDiscover.Location = New System.Drawing.Point(12, 12)
        Me.btnDiscover.Name = "btnDiscover"
        Me.btnDiscover.Size = New System.Drawing.Size(87, 23)
        Me.btnDiscover.TabIndex = 1
        Me.btnDiscover.Text = "&Discover"
        Me.btnDiscover.UseVisualStyleBackColor = True
        '
        'btnSetIP
        '
        Me.btnSetIP.Location = New System.Drawing.Point(105, 12)
        Me.btnSetIP.Name = "btnSetIP"
        Me.btnSetIP.Size = New System.Drawing.Size(87, 23)
        Me.btnSetIP.TabIndex = 2
        Me.btnSetIP.Text = "&Set IP"
        Me.btnSetIP.UseVisualStyleBackColor = True
        '
        'btnSequence
        '
        Me.btnSequence.Location = New System.Drawing.Point(198, 12)
        Me.btnSequence.Name = "btnSequence"
        Me.btnSequence.Size = New System.Drawing.Size(87, 23)
        Me.btnSequence.TabIndex = 3
        Me.btnSequence.Text = "Se&quence"
        Me.btnSequence.UseVisualStyleBackColor = True
        '
        'btnUPSSetIP
        '
        Me.btnUPSSetIP.Location = New System.Drawing.Point(291, 12)
        Me.btnUPSSetIP.Name = "btnUPSSetIP"
        Me.btnUPSSetIP.Size = New System.Drawing.Size(87, 23)
        Me.btnUPSSetIP.TabIndex = 4
        Me.btnUPSSetIP.Text = "&UPS Set IP"
        Me.btnUPSSetIP.UseVisualStyleBackColor = True
        '
        'btnControlTest
        '
        Me.btnControlTest.Location = New System.Drawing.Point(384, 12)
        Me.btnControlTest.Name = "btnControlTest"
        Me.btnControlTest.Size = New System.Drawing.Size(87, 23)
        Me.btnControlTest.TabIndex = 5
        Me.btnControlTest.Text = "&Control Test"
        Me.btnControlTest.UseVisualStyleBackColor = True
        '
        'btnUDPTest
        '
        Me.btnUDPTest.Location = New System.Drawing.Point(477, 12)
        Me.btnUDPTest.Name = "btnUDPTest"
        Me.btnUDPTest.Size = New System.Drawing.Size(87, 23)
        Me.btnUDPTest.TabIndex = 6
        Me.btnUDPTest.Text = "U&DP Test"
        Me.btnUDPTest.UseVisualStyleBackColor = True
        '
        'DataGridView1
        '
        Me.DataGridView1.AllowUserToAddRows = False
        Me.DataGridView1.AllowUserToDeleteRows = False
        Me.DataGridView1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DataGridView1.AutoSizeColumnsMode = System.Windows.Forms.DataGridViewAutoSizeColumnsMode.Fill
        Me.DataGridView1.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.DataGridView1.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.colName, Me.colMAC, Me.colDHCP, Me.colIPAddress, Me.colSubnetMask, Me.colGateway, Me.colDNS, Me.colHTTPPort})
        Me.DataGridView1.Location = New System.Drawing.Point(12, 41)
        Me.DataGridView1.MultiSelect = False
        Me.DataGridView1.Name = "DataGridView1"
        Me.DataGridView1.ReadOnly = True
        Me.DataGridView1.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.DataGridView1.Size = New System.Drawing.Size(760, 308)
        Me.DataGridView1.TabIndex = 0
        '
        'colName
        '
        Me.colName.HeaderText = "Name"
        Me.colName.Name = "colName"
        '
        'colMAC
        '
        Me.colMAC.HeaderText = "MAC Address"
        Me.colMAC.Name = "colMAC"
        '
        'colDHCP
        '
        Me.colDHCP.HeaderText = "DHCP"
        Me.colDHCP.Name = "colDHCP"
        '
        'colIPAddress
        '
        Me.colIPAddress.HeaderText = "IP Address"
        Me.colIPAddress.Name = "colIPAddress"
        '
        'colSubnetMask
        '
        Me.colSubnetMask.HeaderText = "Subnet Mask"
        Me.colSubnetMask.Name = "colSubnetMask"
        '
        'colGateway
        '
        Me.colGateway.HeaderText = "Gateway"
        Me.colGateway.Name = "colGateway"
        '
        'colDNS
        '
        Me.colDNS.HeaderText = "DNS Server"
        Me.colDNS.Name = "colDNS"
        '
        'colHTTPPort
        '
        Me.colHTTPPort.HeaderText = "HTTP Port"
        Me.colHTTPPort.Name = "colHTTPPort"
        '
        'frmMain
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.BackColor = System.Drawing.Color.FromArgb(CType(CType(100, Byte), Integer), CType(CType(137, Byte), Integer), CType(CType(161, Byte), Integer))
        Me.ClientSize = New System.Drawing.Size(784, 361)
        Me.Controls.Add(Me.btnUDPTest)
        Me.Controls.Add(Me.btnControlTest)
        Me.Controls.Add(Me.btnUPSSetIP)
        Me.Controls.Add(Me.btnSequence)
        Me.Controls.Add(Me.btnSetIP)
        Me.Controls.Add(Me.btnDiscover)
        Me.Controls.Add(Me.DataGridView1)
        Me.Name = "frmMain"
        Me.Text = "Discovery"
        CType(Me.DataGridView1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents DataGridView1 As DataGridView
    Friend WithEvents colName As DataGridViewTextBoxColumn
    Friend WithEvents colMAC As DataGridViewTextBoxColumn
    Friend WithEvents colDHCP As DataGridViewTextBoxColumn
    Friend WithEvents colIPAddress As DataGridViewTextBoxColumn
    Friend WithEvents colSubnetMask As DataGridViewTextBoxColumn
    Friend WithEvents colGateway As DataGridViewTextBoxColumn
    Friend WithEvents colDNS As DataGridViewTextBoxColumn
    Friend WithEvents colHTTPPort As DataGridViewTextBoxColumn
    Friend WithEvents btnDiscover As Button
    Friend WithEvents btnSetIP As Button
    Friend WithEvents btnSequence As Button
    Friend WithEvents btnUPSSetIP As Button
    Friend WithEvents btnControlTest As Button
    Friend WithEvents btnUDPTest As Button
End Class
