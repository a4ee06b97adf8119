''' <summary>
''' Extends the burn-speed control with a device selector placed in the same table layout, and keeps
''' the speed part tied to the chosen device. When the selector first becomes visible, or when its
''' selection changes, the selected device letter is passed to BurnSpeedDeviceLetter. A selection
''' change also enables or disables cboBurnSpeed and is re-raised as this control's
''' SelectedIndexChanged.
''' </summary>
<System.CLSCompliant(False)> _
Public Class DeviceAndSpeedSelect

    Inherits CDBurnerXP.Controls.CDBBurnSpeed

#Region "Events"
    Public Event SelectedIndexChanged(ByVal sender As Object, ByVal e As EventArgs)
#End Region

#Region "Properties"
    Private WithEvents m_DriveSelect As New DeviceSelect

    Public Overloads Property Enabled() As Boolean
        Get
            Return MyBase.Enabled
        End Get
        Set(ByVal value As Boolean)
            MyBase.Enabled = value
            DeviceSelect.Enabled = value
        End Set
    End Property

    <System.ComponentModel.Browsable(False)> _
    <CLSCompliant(False)> _
   Public ReadOnly Property DeviceSelect() As DeviceSelect
        Get
            Return m_DriveSelect
        End Get
    End Property

    Public Property ShowText() As Boolean
        Get
            Return lblBurnSpeed.Visible
        End Get
        Set(ByVal value As Boolean)
            lblBurnSpeed.Visible = value
        End Set
    End Property


#End Region
    Public Sub New()
        MyBase.new()

        ' This call is required by the Windows Form Designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        'Add cd drive selector combobox to layout panel
        tblLayout.ColumnCount += 1
        ' The new column at index 1 takes all spare width. The speed box and check box move one
        ' column right, so the selector can sit in column 1.
        tblLayout.ColumnStyles.Insert(1, New ColumnStyle(SizeType.Percent, 100))
        tblLayout.SetColumn(chkOverride, 3)
        tblLayout.SetColumn(cboBurnSpeed, 2)
        tblLayout.Controls.Add(m_DriveSelect, 1, 0)

        m_DriveSelect.TabIndex = 0
        cboBurnSpeed.TabIndex = 1

        m_DriveSelect.Anchor = AnchorStyles.Left Or AnchorStyles.Top Or AnchorStyles.Right Or AnchorStyles.Bottom
    End Sub

   
#Region "Events"
    Private Sub OnLoaded(ByVal sender As Object, ByVal e As EventArgs) Handles m_DriveSelect.VisibleChanged
        ' The letter is seeded only while none is set, so later visibility changes do not
        ' overwrite a device chosen since then.
        If m_DriveSelect.SelectedDeviceLetter IsNot Nothing And BurnSpeedDeviceLetter Is Nothing Then
            BurnSpeedDeviceLetter = m_DriveSelect.SelectedDeviceLetter
        End If
    End Sub


    Private Sub OnDeviceChanged(ByVal sender As Object, ByVal e As EventArgs) Handles m_DriveSelect.SelectedIndexChanged
        cboBurnSpeed.Enabled = m_DriveSelect.SelectedDeviceLetter IsNot Nothing

        If m_DriveSelect.SelectedDeviceLetter IsNot Nothing Then
            BurnSpeedDeviceLetter = m_DriveSelect.SelectedDeviceLetter
        End If

        ' The event is raised with Nothing as its arguments, so handlers must not read e.
        RaiseEvent SelectedIndexChanged(Me, Nothing)
    End Sub
#End Region


End Class
