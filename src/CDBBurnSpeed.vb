' Fills a write-speed combo box for the current drive and reports the chosen speed through
' SpeedChanged. A drive change (BurnSpeedDevice or BurnSpeedDeviceLetter), a toggle of the
' override check box, or a media notification from the shared CDNotifier calls LoadBurnSpeedCombo.
' It builds a list with LoadSpeedCollection, sorts it and removes duplicates in CleanupSpeeds,
' binds it, and selects the first entry. Each selection copies the entry into the m_WriteSpeed
' fields and raises SpeedChanged. SetLastWriteSpeed only selects from the list already loaded, so
' it has to be set after a device is assigned.
Imports CDBurnerXP.Burning
Imports NMSDVDXLib

Partial Public Class CDBBurnSpeed

    'NOTE
    '=========
    'In the MediaInserted and MediaRemoved events, the LoadBurnSpeedCombo method is run on the UI thread so that 
    'the combo box control can safely be updated.
    '=========

    Private m_Device As NMSDVDXLib.DeviceX
    Private m_DeviceLetter As String
    Private m_BurnSpeedLabel As String = "Write Speed"
    Private m_BurnSpeedLabelEnabled As Boolean = True
    Private m_BurnSpeedCheckBoxLabel As String = "Override Speed Detect"
    Private m_BurnSpeedCheckBoxEnabled As Boolean = True
    Private m_BurnSpeedCheckBoxChecked As Boolean = False
    Private m_BurnSpeedComboBoxEnabled As Boolean = True
    Private Shared m_MaxSpeedLabel As String = "Maximum"
    ''' <summary>
    ''' The combo box is bound to a fresh list from LoadSpeedCollection on each reload, not to this
    ''' field.
    ''' </summary>
    Private m_SpeedColl As New List(Of BurnSpeed)
    Private m_WriteSpeedDescription As String = ""
    Private m_WriteSpeedLongValue As Long = 0
    Private m_WriteSpeedShortValue As Integer = 0
    ''' <summary>
    ''' KB/s value that LoadLastWriteSpeed looks for among the loaded entries.
    ''' </summary>
    Private m_SetLastWriteSpeed As Long = 0
    ''' <summary>
    ''' The notifier is shared by every instance, and the constructor subscribes to its media
    ''' events.
    ''' </summary>
    Private m_Notifier As CDNotifier = CDNotifier.Instance
    ''' <summary>
    ''' Raised from the selection handler, including when the list is empty.
    ''' </summary>
    Public Event SpeedChanged(ByVal sender As Object, ByVal e As SpeedChangeEventArgs)

#Region " Public Properties"

    <System.ComponentModel.Browsable(True) _
    , System.ComponentModel.DefaultValue("Write Speed") _
    , System.ComponentModel.Description("Get or set the text of the burn speed combo box label")> _
    Public Property BurnSpeedLabel() As String
        Get
            Return m_BurnSpeedLabel
        End Get
        Set(ByVal value As String)
            m_BurnSpeedLabel = value
            lblBurnSpeed.Text = m_BurnSpeedLabel
        End Set
    End Property

    <System.ComponentModel.Browsable(True) _
    , System.ComponentModel.DefaultValue(True) _
    , System.ComponentModel.Description("Enable or disable the text of the burn speed combo box label")> _
    Public Property BurnSpeedLabelEnabled() As Boolean
        Get
            Return m_BurnSpeedLabelEnabled
        End Get
        Set(ByVal value As Boolean)
            m_BurnSpeedLabelEnabled = value
            lblBurnSpeed.Enabled = m_BurnSpeedLabelEnabled
        End Set
    End Property

    <System.ComponentModel.Browsable(True) _
    , System.ComponentModel.DefaultValue("Override Speed Detect") _
    , System.ComponentModel.Description("Get or set the text of the burn speed override check box")> _
    Public Property BurnSpeedCheckBoxLabel() As String
        Get
            Return m_BurnSpeedCheckBoxLabel
        End Get
        Set(ByVal value As String)
            m_BurnSpeedCheckBoxLabel = value
            chkOverride.Text = m_BurnSpeedCheckBoxLabel
        End Set
    End Property

    <System.ComponentModel.Browsable(True) _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("Check or uncheck the burn speed override check box")> _
    Public Property BurnSpeedCheckBoxChecked() As Boolean
        Get
            Return m_BurnSpeedCheckBoxChecked
        End Get
        Set(ByVal value As Boolean)
            m_BurnSpeedCheckBoxChecked = value
            ' Changing the check state here raises CheckedChanged and reloads the list. Clicking
            ' the check box updates the stored value there.
            chkOverride.Checked = m_BurnSpeedCheckBoxChecked
        End Set
    End Property

    ''' <summary>
    ''' Shared, so changing it affects every instance, and only from that instance's next reload.
    ''' </summary>
    <System.ComponentModel.Browsable(False)> _
    Public Shared Property MaximumSpeedLabel() As String
        Get
            Return m_MaxSpeedLabel
        End Get
        Set(ByVal value As String)
            m_MaxSpeedLabel = value
        End Set
    End Property

    <System.CLSCompliant(False) _
    , System.ComponentModel.Browsable(False) _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("Set the current write speed as the actual speed in KB/s")> _
    Public WriteOnly Property SetLastWriteSpeed() As Long
        Set(ByVal value As Long)
            ' The value is stored before LoadLastWriteSpeed runs because that method reads the
            ' field to find a match.
            m_SetLastWriteSpeed = value
            LoadLastWriteSpeed()
        End Set
    End Property

    <System.CLSCompliant(False) _
    , System.ComponentModel.Browsable(False) _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("Get the current write speed as the actual speed in KB/s")> _
    Public ReadOnly Property WriteSpeedLongValue() As Long
        Get
            Return m_WriteSpeedLongValue
        End Get
    End Property

    <System.CLSCompliant(False) _
    , System.ComponentModel.Browsable(False) _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("Get the description for the current write speed")> _
    Public ReadOnly Property WriteSpeedDescription() As String
        Get
            Return m_WriteSpeedDescription
        End Get
    End Property

    <System.CLSCompliant(False) _
    , System.ComponentModel.Browsable(False) _
    , System.ComponentModel.DefaultValue(False) _
    , System.ComponentModel.Description("Set the media device")> _
    Public WriteOnly Property BurnSpeedDevice() As NMSDVDXLib.DeviceX
        Set(ByVal Value As DeviceX)
            ' A Nothing device is ignored, so the current device and its list stay.
            If Value Is Nothing Then Exit Property
            ' Setting the same instance again does not rebuild the list, so the user's current
            ' selection is kept.
            If Not m_Device Is Value Then
                m_Device = Value
                LoadBurnSpeedCombo()
            End If
        End Set
    End Property

    <System.ComponentModel.Browsable(False) _
    , System.ComponentModel.Description("Set the media device by its drive letter")> _
    Public Property BurnSpeedDeviceLetter() As String
        Get
            Return m_DeviceLetter
        End Get
        Set(ByVal value As String)
            ' The letter is stored even when no device matches it; if the lookup yields Nothing,
            ' the device setter returns early and the previous device remains.
            m_DeviceLetter = value
            BurnSpeedDevice = NMSDVDXLib.DeviceX.Devices.Find(Function(d) d.Letter = value)
        End Set
    End Property

#End Region

#Region " Media Events"

    ''' <summary>
    ''' Selects the first entry whose KB/s value equals m_SetLastWriteSpeed exactly. If nothing
    ''' matches or the list is empty, the current selection is unchanged.
    ''' </summary>
    Private Sub LoadLastWriteSpeed()
        If Not cboBurnSpeed.Items.Count > 0 Then Exit Sub
        For Each item As BurnSpeed In cboBurnSpeed.Items
            If item.SpeedLongValue = m_SetLastWriteSpeed Then
                cboBurnSpeed.SelectedItem = item
                Exit Sub
            End If
        Next
    End Sub

    Private Sub LoadBurnSpeedCombo()
        If m_Device Is Nothing Then Exit Sub
        Dim speedColl As List(Of BurnSpeed) = LoadSpeedCollection(m_Device)
        ' DataSource is replaced by a new list on each call, which discards the previous entries
        ' and selection.
        cboBurnSpeed.DataSource = speedColl
        cboBurnSpeed.ValueMember = "SpeedLongValue"
        cboBurnSpeed.DisplayMember = "SpeedDescription"
        ' The list is sorted fastest first, so index 0 picks the highest speed and raises
        ' SpeedChanged with it.
        If (cboBurnSpeed.Items.Count > 0) Then cboBurnSpeed.SelectedIndex = 0
    End Sub

    Private Sub MediaInserted(ByVal label As String)
        If Me.IsDisposed Then Exit Sub
        ' BeginInvoke throws InvalidOperationException when the control has no window handle. That
        ' happens before the handle exists or during teardown, and such a notification is dropped.
        Try : Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf LoadBurnSpeedCombo)) : Catch ex As InvalidOperationException : End Try
    End Sub

    Private Sub MediaRemoved(ByVal label As String)
        If Me.IsDisposed Then Exit Sub
        Try : Me.BeginInvoke(New System.Windows.Forms.MethodInvoker(AddressOf LoadBurnSpeedCombo)) : Catch ex As InvalidOperationException : End Try
    End Sub

    ''' <summary>
    ''' Builds one of four lists. If the drive reports no speeds or a zero maximum, it gives a
    ''' single "Maximum" entry of 0. For CD or DVD media it gives the drive's reported speeds, or
    ''' generated speeds when override is checked. For other media it gives a single "Maximum" entry
    ''' set to the drive's maximum.
    ''' </summary>
    Private Function LoadSpeedCollection(ByVal device As NMSDVDXLib.DeviceX) As List(Of BurnSpeed)
        ' BurnSpeed is a structure, so each coll.Add stores a copy, and reusing this one variable
        ' for every entry does not alias them.
        Dim speed As New BurnSpeed
        Dim coll As New List(Of BurnSpeed)
        Dim maxSpeed As Long
        Dim i As Integer = 0
        ' The device is refreshed when the media type reads 0, before its speed count and maximum
        ' are queried.
        If m_Device.GetDiscInfo.GetMediaType = 0 Then m_Device.Refresh(False)
        If m_Device.GetWriteSpeedCount = 0 OrElse m_Device.GetMaxWriteSpeed = 0 Then
            'not sure that this will happen, and can't simulate it to test
            speed.SpeedDescription = m_MaxSpeedLabel
            speed.SpeedLongValue = 0
            speed.SpeedShortValue = 0
            coll.Add(speed)
        ElseIf m_Device.GetDiscInfo.IsCDMediaType OrElse m_Device.GetDiscInfo.IsDVDMediaType Then
            If Not chkOverride.Checked Then
                'add burn speeds as reported from the drive
                For i = 0 To m_Device.GetWriteSpeedCount - 1
                    ' The short value is the drive's display multiple for the reported KB/s value,
                    ' and it is the key CleanupSpeeds uses to remove duplicates.
                    speed.SpeedLongValue = m_Device.GetWriteSpeedValue(CShort(i))
                    speed.SpeedShortValue = m_Device.CalculateDisplaySpeed(CInt(speed.SpeedLongValue))
                    speed.SpeedDescription = speed.SpeedShortValue.ToString & "x (" _
                        & speed.SpeedLongValue.ToString("0,0") & " KB/s)"
                    coll.Add(speed)
                Next
            Else
                'add burn speeds in hard-coded decrements
                maxSpeed = CLng(m_Device.GetMaxWriteSpeed / m_Device.CalculateDisplaySpeed(m_Device.GetMaxWriteSpeed))
                ' Counts down by two from the display speed. With 4 the loop yields 4 and 2 (8000
                ' and 4000), and the line after it adds 1 (2000).
                For i = CInt(Int(m_Device.CalculateDisplaySpeed(m_Device.GetMaxWriteSpeed))) To 1 Step -2
                    speed.SpeedLongValue = i * maxSpeed
                    speed.SpeedShortValue = i
                    speed.SpeedDescription = speed.SpeedShortValue.ToString & "x (" _
                        & speed.SpeedLongValue.ToString("0,0") & " KB/s)"
                    coll.Add(speed)
                Next
                ' 1x is added unconditionally. When the display speed is odd (5, 3, 1), the loop
                ' already produced 1x, and CleanupSpeeds removes the repeat.
                speed.SpeedLongValue = 1 * maxSpeed
                speed.SpeedShortValue = 1
                speed.SpeedDescription = speed.SpeedShortValue.ToString & "x (" _
                    & speed.SpeedLongValue.ToString("0,0") & " KB/s)"
                coll.Add(speed)
            End If
        Else
            ' Media that is neither CD nor DVD gets only the drive's maximum, with short value 0.
            speed.SpeedDescription = m_MaxSpeedLabel
            speed.SpeedLongValue = m_Device.GetMaxWriteSpeed
            speed.SpeedShortValue = 0
            coll.Add(speed)
        End If
        Return CleanupSpeeds(coll)
    End Function

    'some drives can return duplicate burn speeds, or readers can return write speeds
    'so here we remove duplicates and bogus speeds
    Private Function CleanupSpeeds(ByVal coll As List(Of BurnSpeed)) As List(Of BurnSpeed)
        ' -1 cannot match any real short value, so the first entry is always kept.
        Dim lastSpeed As Integer = -1
        Dim cleanColl As New List(Of BurnSpeed)
        ' CompareTo is reversed, so this sort orders fastest first. Among entries with equal short
        ' values, the first one, which has the highest KB/s, is kept. For example, 8x at 1400 and
        ' 8x at 1350 keep only 1400.
        coll.Sort()
        For Each speed As BurnSpeed In coll
            ' Only adjacent entries are compared, which is enough because the sort places equal
            ' short values next to each other.
            If Not speed.SpeedShortValue = lastSpeed Then
                lastSpeed = CInt(speed.SpeedShortValue)
                cleanColl.Add(speed)
            End If
        Next
        Return cleanColl
    End Function

#End Region

#Region " UI Events"

    Private Sub cboBurnSpeed_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cboBurnSpeed.SelectedIndexChanged
        Dim speed As BurnSpeed
        Dim args As New SpeedChangeEventArgs
        ' When the list is empty, the stored fields keep their previous values and the event is
        ' raised with empty arguments (Nothing and 0).
        If cboBurnSpeed.Items.Count > 0 Then
            speed = CType(cboBurnSpeed.SelectedItem, BurnSpeed)
            m_WriteSpeedDescription = speed.SpeedDescription
            m_WriteSpeedLongValue = speed.SpeedLongValue
            m_WriteSpeedShortValue = CInt(speed.SpeedShortValue)
            args.speedDescription = m_WriteSpeedDescription
            args.speedLongValue = m_WriteSpeedLongValue
        End If
        RaiseEvent SpeedChanged(sender, args)
    End Sub

    Private Sub chkOverride_CheckedChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles chkOverride.CheckedChanged
        ' Keeps the property's stored value in step with a user click before the list is rebuilt
        ' in the mode the box now selects.
        m_BurnSpeedCheckBoxChecked = chkOverride.Checked
        LoadBurnSpeedCombo()
    End Sub

#End Region

    Public Sub New()
        InitializeComponent()
        ' Subscribing after InitializeComponent ensures the combo box exists before any
        ' notification can reload it.
        AddHandler m_Notifier.MediaInserted, AddressOf MediaInserted
        AddHandler m_Notifier.MediaRemoved, AddressOf MediaRemoved
    End Sub

End Class

''' <summary>
''' One entry in the speed list. The combo box shows SpeedDescription and uses SpeedLongValue (KB/s)
''' as its value.
''' </summary>
Public Structure BurnSpeed
    Implements IComparable(Of BurnSpeed)
    Private m_SpeedDescription As String
    Private m_SpeedLongValue As Long
    Private m_SpeedShortValue As Double

    Public Function CompareTo(ByVal other As BurnSpeed) As Integer Implements IComparable(Of BurnSpeed).CompareTo
        ' The comparison is reversed (other against Me), so ascending sorts put the higher KB/s
        ' value first.
        Return other.m_SpeedLongValue.CompareTo(Me.m_SpeedLongValue)
    End Function

    Public Property SpeedDescription() As String
        Get
            Return m_SpeedDescription
        End Get
        Set(ByVal value As String)
            m_SpeedDescription = value
        End Set
    End Property

    Public Property SpeedLongValue() As Long
        Get
            Return m_SpeedLongValue
        End Get
        Set(ByVal value As Long)
            m_SpeedLongValue = value
        End Set
    End Property

    ''' <summary>
    ''' The display multiple. It is stored as Double because it holds the drive's calculated value,
    ''' and 0 marks a "Maximum" entry.
    ''' </summary>
    Public Property SpeedShortValue() As Double
        Get
            Return m_SpeedShortValue
        End Get
        Set(ByVal value As Double)
            m_SpeedShortValue = value
        End Set
    End Property

End Structure

''' <summary>
''' Carries the selected description and KB/s value. Both fields stay at Nothing and 0 when the list
''' was empty.
''' </summary>
Public Class SpeedChangeEventArgs : Inherits EventArgs
    Public speedDescription As String
    Public speedLongValue As Long
End Class
