<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class CDBText
    Inherits System.Windows.Forms.UserControl

    'UserControl überschreibt den Löschvorgang, um die Komponentenliste zu bereinigen.
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            If Not Lic Is Nothing Then
                Lic.Dispose()
                Lic = Nothing
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
            TextImage.Dispose()
            FGImage.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents tmrScroll As System.Windows.Forms.Timer

    'Wird vom Windows Form-Designer benötigt.
    Private components As System.ComponentModel.IContainer

    'Hinweis: Die folgende Prozedur ist für den Windows Form-Designer erforderlich.
    'Das Bearbeiten ist mit dem Windows Form-Designer möglich.  
    'Das Bearbeiten mit dem Code-Editor ist nicht möglich.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.components = New System.ComponentModel.Container
        Me.tmrScroll = New System.Windows.Forms.Timer(Me.components)
        '
        'CDBText
        '
        Me.Name = "CDBText"
        Me.Size = New System.Drawing.Size(216, 16)

    End Sub

End Class
