''' <summary>
''' A drop-down list of the letters of the machine's drives, the first one selected when there is
''' any.
''' </summary>
<System.CLSCompliant(False)> _
Public Class DeviceSelect
    Inherits System.Windows.Forms.ComboBox

    Public Sub New()
        DropDownStyle = ComboBoxStyle.DropDownList
        For Each device As NMSDVDXLib.DeviceX In NMSDVDXLib.DeviceX.Devices
            Items.Add(device.Letter)
        Next
        If Items.Count > 0 Then SelectedIndex = 0
    End Sub

    ''' <summary>
    ''' Nothing when no drive is selected.
    ''' </summary>
    Public ReadOnly Property SelectedDeviceLetter() As String
        Get
            Return CStr(SelectedItem)
        End Get
    End Property

End Class
