Imports System.ComponentModel

Partial Class CDBLabel

    Private WithEvents tmrRefresh As System.Timers.Timer
    '-- required by designer 
    Private components As System.ComponentModel.IContainer

    '-- throw away the license and stop the refresh timer at disposal 
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing Then
            tmrRefresh.Dispose()
            If Not (m_Lic Is Nothing) Then
                m_Lic.Dispose()
                m_Lic = Nothing
            End If
            If Not (components Is Nothing) Then
                components.Dispose()
            End If
        End If
        MyBase.Dispose(disposing)
    End Sub

    '-- required by designer, do not use source-editor to modify. 
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.tmrRefresh = New System.Timers.Timer()
        CType(Me.tmrRefresh, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tmrRefresh
        '
        Me.tmrRefresh.Interval = 150
        Me.tmrRefresh.SynchronizingObject = Me
        '
        'CDBLabel
        '
        Me.Name = "CDBLabel"
        Me.Size = New System.Drawing.Size(120, 24)
        CType(Me.tmrRefresh, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

End Class
