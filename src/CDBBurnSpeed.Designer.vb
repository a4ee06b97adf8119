<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CDBBurnSpeed
    Inherits System.Windows.Forms.UserControl

    'UserControl overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing Then
                If components IsNot Nothing Then components.Dispose()
                RemoveHandler m_Notifier.MediaInserted, AddressOf MediaInserted
                RemoveHandler m_Notifier.MediaRemoved, AddressOf MediaRemoved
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
        Me.cboBurnSpeed = New System.Windows.Forms.ComboBox
        Me.chkOverride = New System.Windows.Forms.CheckBox
        Me.lblBurnSpeed = New System.Windows.Forms.Label
        Me.tblLayout = New System.Windows.Forms.TableLayoutPanel
        Me.tblLayout.SuspendLayout()
        Me.SuspendLayout()
        '
        'cboBurnSpeed
        '
        Me.cboBurnSpeed.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.cboBurnSpeed.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboBurnSpeed.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboBurnSpeed.FormattingEnabled = True
        Me.cboBurnSpeed.Location = New System.Drawing.Point(78, 3)
        Me.cboBurnSpeed.Name = "cboBurnSpeed"
        Me.cboBurnSpeed.Size = New System.Drawing.Size(109, 21)
        Me.cboBurnSpeed.TabIndex = 0
        '
        'chkOverride
        '
        Me.chkOverride.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.chkOverride.AutoSize = True
        Me.chkOverride.Location = New System.Drawing.Point(193, 3)
        Me.chkOverride.Name = "chkOverride"
        Me.chkOverride.Size = New System.Drawing.Size(135, 22)
        Me.chkOverride.TabIndex = 1
        Me.chkOverride.Text = "Override Speed Detect"
        Me.chkOverride.UseVisualStyleBackColor = True
        '
        'lblBurnSpeed
        '
        Me.lblBurnSpeed.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left), System.Windows.Forms.AnchorStyles)
        Me.lblBurnSpeed.AutoSize = True
        Me.lblBurnSpeed.Location = New System.Drawing.Point(3, 0)
        Me.lblBurnSpeed.Name = "lblBurnSpeed"
        Me.lblBurnSpeed.Size = New System.Drawing.Size(69, 28)
        Me.lblBurnSpeed.TabIndex = 2
        Me.lblBurnSpeed.Text = "Write Speed:"
        Me.lblBurnSpeed.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'tblLayout
        '
        Me.tblLayout.ColumnCount = 3
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 115.0!))
        Me.tblLayout.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle)
        Me.tblLayout.Controls.Add(Me.chkOverride, 2, 0)
        Me.tblLayout.Controls.Add(Me.cboBurnSpeed, 1, 0)
        Me.tblLayout.Controls.Add(Me.lblBurnSpeed, 0, 0)
        Me.tblLayout.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tblLayout.Location = New System.Drawing.Point(0, 0)
        Me.tblLayout.Name = "tblLayout"
        Me.tblLayout.RowCount = 1
        Me.tblLayout.RowStyles.Add(New System.Windows.Forms.RowStyle)
        Me.tblLayout.Size = New System.Drawing.Size(405, 28)
        Me.tblLayout.TabIndex = 3
        '
        'CDBBurnSpeed
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.tblLayout)
        Me.Name = "CDBBurnSpeed"
        Me.Size = New System.Drawing.Size(405, 28)
        Me.tblLayout.ResumeLayout(False)
        Me.tblLayout.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Protected WithEvents cboBurnSpeed As System.Windows.Forms.ComboBox
    Protected WithEvents chkOverride As System.Windows.Forms.CheckBox
    Protected WithEvents lblBurnSpeed As System.Windows.Forms.Label
    Protected WithEvents tblLayout As System.Windows.Forms.TableLayoutPanel

End Class
