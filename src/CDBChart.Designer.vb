Partial Public Class CDBChart
#Region " Vom Designer generierter Code "

    Public Sub New()
        MyBase.New()
        InitializeComponent()
    End Sub

    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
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

    Friend WithEvents picBackGround As System.Windows.Forms.PictureBox
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(CDBChart))
        Me.picBackGround = New System.Windows.Forms.PictureBox
        Me.SuspendLayout()
        '
        'picBackGround
        '
        Me.picBackGround.BackColor = System.Drawing.SystemColors.Control
        Me.picBackGround.Dock = System.Windows.Forms.DockStyle.Fill
        Me.picBackGround.Image = CType(resources.GetObject("picBackGround.Image"), System.Drawing.Image)
        Me.picBackGround.Location = New System.Drawing.Point(0, 0)
        Me.picBackGround.Name = "picBackGround"
        Me.picBackGround.Size = New System.Drawing.Size(152, 152)
        Me.picBackGround.SizeMode = System.Windows.Forms.PictureBoxSizeMode.StretchImage
        Me.picBackGround.TabIndex = 0
        Me.picBackGround.TabStop = False
        Me.picBackGround.Visible = False
        '
        'CDBChart
        '
        Me.Controls.Add(Me.picBackGround)
        Me.Name = "ChartControl"
        Me.Size = New System.Drawing.Size(152, 152)
        Me.ResumeLayout(False)

    End Sub

#End Region
End Class
