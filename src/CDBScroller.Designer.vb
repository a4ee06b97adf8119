Partial Class CDBScroller
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not (Lic Is Nothing) Then
                Lic.Dispose()
                Lic = Nothing
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Required by the Component Designer
    Private components As System.ComponentModel.IContainer

    Friend WithEvents picLogo As System.Windows.Forms.PictureBox
    Friend WithEvents lblHeader As System.Windows.Forms.Label
    Friend WithEvents lblNames As System.Windows.Forms.Label
    Friend WithEvents tmrScroll As System.Windows.Forms.Timer
    Friend WithEvents lblSemiHeader As System.Windows.Forms.Label
    'NOTE: The following procedure is required by the Component Designer
    'It can be modified using the Component Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.picLogo = New System.Windows.Forms.PictureBox
        Me.lblHeader = New System.Windows.Forms.Label
        Me.lblNames = New System.Windows.Forms.Label
        Me.tmrScroll = New System.Windows.Forms.Timer(Me.components)
        Me.lblSemiHeader = New System.Windows.Forms.Label
        Me.SuspendLayout()
        '
        'picLogo
        '
        Me.picLogo.BackColor = System.Drawing.Color.Transparent
        Me.picLogo.Location = New System.Drawing.Point(208, 8)
        Me.picLogo.Name = "picLogo"
        Me.picLogo.Size = New System.Drawing.Size(120, 80)
        Me.picLogo.SizeMode = System.Windows.Forms.PictureBoxSizeMode.AutoSize
        Me.picLogo.TabIndex = 0
        Me.picLogo.TabStop = False
        Me.picLogo.Visible = False
        '
        'lblHeader
        '
        Me.lblHeader.Font = New System.Drawing.Font("Tahoma", 14.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblHeader.Location = New System.Drawing.Point(200, 96)
        Me.lblHeader.Name = "lblHeader"
        Me.lblHeader.Size = New System.Drawing.Size(120, 24)
        Me.lblHeader.TabIndex = 1
        Me.lblHeader.Text = "Label1"
        Me.lblHeader.Visible = False
        '
        'lblNames
        '
        Me.lblNames.Font = New System.Drawing.Font("Tahoma", 6.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNames.Location = New System.Drawing.Point(72, 96)
        Me.lblNames.Name = "lblNames"
        Me.lblNames.Size = New System.Drawing.Size(120, 24)
        Me.lblNames.TabIndex = 2
        Me.lblNames.Text = "Label2"
        Me.lblNames.Visible = False
        '
        'tmrScroll
        '
        Me.tmrScroll.Interval = 60
        '
        'lblSemiHeader
        '
        Me.lblSemiHeader.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblSemiHeader.Location = New System.Drawing.Point(104, 56)
        Me.lblSemiHeader.Name = "lblSemiHeader"
        Me.lblSemiHeader.Size = New System.Drawing.Size(88, 24)
        Me.lblSemiHeader.TabIndex = 3
        Me.lblSemiHeader.Text = "Label1"
        Me.lblSemiHeader.Visible = False
        '
        'CDBScroller
        '
        Me.BackColor = System.Drawing.SystemColors.Control
        Me.Controls.Add(Me.lblSemiHeader)
        Me.Controls.Add(Me.lblNames)
        Me.Controls.Add(Me.lblHeader)
        Me.Controls.Add(Me.picLogo)
        Me.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Name = "CDBScroller"
        Me.Size = New System.Drawing.Size(336, 150)
        Me.ResumeLayout(False)

    End Sub

End Class
