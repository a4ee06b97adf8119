' Stand-in for the burning engine's COM library NMSDVDXLib, which can't be had here. It stands for
' the machine's drives, a device: whoever builds a drive (the example, a test) sets its letter, its
' disc and its write speeds, and adds it to Devices.

''' <summary>
''' The disc in a stand-in drive.
''' </summary>
Public Enum MediaKind
    None = 0
    CD = 1
    DVD = 2
    Other = 3
End Enum

Public Class DeviceX

    ''' <summary>
    ''' The machine's drives, empty until a caller adds one.
    ''' </summary>
    Public Shared ReadOnly Devices As New List(Of DeviceX)

    Public Letter As String
    Public Media As MediaKind
    ''' <summary>
    ''' Write speeds in KB/s, in the order the drive reports them.
    ''' </summary>
    Public WriteSpeeds As New List(Of Integer)

    Public Sub New(ByVal letter As String, ByVal media As MediaKind, ByVal ParamArray writeSpeeds As Integer())
        Me.Letter = letter
        Me.Media = media
        Me.WriteSpeeds.AddRange(writeSpeeds)
    End Sub

    Public Function GetDiscInfo() As DiscInfo
        Return New DiscInfo(Media)
    End Function

    ''' <summary>
    ''' A stand-in drive's state is whatever its builder set last, so there is nothing to re-read.
    ''' </summary>
    Public Sub Refresh(ByVal wait As Boolean)
    End Sub

    Public Function GetWriteSpeedCount() As Integer
        Return WriteSpeeds.Count
    End Function

    Public Function GetMaxWriteSpeed() As Integer
        Dim max As Integer = 0
        For Each speed As Integer In WriteSpeeds
            If speed > max Then max = speed
        Next
        Return max
    End Function

    Public Function GetWriteSpeedValue(ByVal index As Short) As Integer
        Return WriteSpeeds(index)
    End Function

    ''' <summary>
    ''' The x-factor of a speed in KB/s for the disc in the drive, to one decimal: 1x is 176.4 KB/s
    ''' on a CD and 1385 KB/s on a DVD. Other discs, or none, give 0.
    ''' </summary>
    Public Function CalculateDisplaySpeed(ByVal speedKBs As Integer) As Double
        Select Case Media
            Case MediaKind.CD : Return Math.Round(speedKBs / 176.4, 1)
            Case MediaKind.DVD : Return Math.Round(speedKBs / 1385, 1)
            Case Else : Return 0
        End Select
    End Function

End Class

Public Class DiscInfo

    Private m_Media As MediaKind

    Public Sub New(ByVal media As MediaKind)
        m_Media = media
    End Sub

    ''' <summary>
    ''' 0 when the drive holds no disc.
    ''' </summary>
    Public Function GetMediaType() As Integer
        Return m_Media
    End Function

    Public Function IsCDMediaType() As Boolean
        Return m_Media = MediaKind.CD
    End Function

    Public Function IsDVDMediaType() As Boolean
        Return m_Media = MediaKind.DVD
    End Function

End Class
