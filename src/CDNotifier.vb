Namespace Global.CDBurnerXP.Burning

    ''' <summary>
    ''' Passes on the program's device-change reports: a disc going into or out of a drive.
    ''' </summary>
    Public Class CDNotifier

        Public Shared ReadOnly Instance As New CDNotifier

        Public Event MediaInserted(ByVal label As String)
        Public Event MediaRemoved(ByVal label As String)

        Public Sub ReportMediaInserted(ByVal label As String)
            RaiseEvent MediaInserted(label)
        End Sub

        Public Sub ReportMediaRemoved(ByVal label As String)
            RaiseEvent MediaRemoved(label)
        End Sub

    End Class

End Namespace
