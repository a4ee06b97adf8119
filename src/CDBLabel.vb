Imports System
Imports System.Drawing
Imports System.ComponentModel
Imports System.Windows.Forms

''' <summary> 
''' A Label used like an CD-player LCD 
''' </summary>
<LicenseProvider(GetType(LicFileLicenseProvider)), _
  ToolboxBitmap(GetType(CDBLabel))> _
Public Class CDBLabel
    Inherits System.Windows.Forms.UserControl

    ' License-Object 
    Private m_Lic As System.ComponentModel.License

    Private m_StatusText As String = ""
    ''' <summary>
    ''' Measured when the control is built and again on each Font change.
    ''' </summary>
    Private m_TextSize As SizeF = Me.MeasureCurrentFont()

    Public Sub New()
        MyBase.New()

        InitializeComponent()

        'setting up drawing style 
        SetStyle(System.Windows.Forms.ControlStyles.UserPaint, True)
        ' With UserPaint and DoubleBuffer, the background is not erased separately; OnPaint
        ' draws it all.
        SetStyle(System.Windows.Forms.ControlStyles.AllPaintingInWmPaint, True)
        SetStyle(System.Windows.Forms.ControlStyles.DoubleBuffer, True)
        SetStyle(System.Windows.Forms.ControlStyles.SupportsTransparentBackColor, True)
    End Sub

    ''' <summary> 
    ''' Gets or sets a value that indicates whether the Label is updating 
    ''' most times of the time (if needed), or rather occasional (f.e. for a text it's enough) 
    ''' </summary>
    Public Property OccasionalUpdate() As Boolean
        Get
            ' True means the timer is running and repaints every 150 ms, whatever the text
            ' does.
            Return tmrRefresh.Enabled
        End Get
        Set(ByVal Value As Boolean)
            If Value = False Then
                Me.tmrRefresh.Stop()
            Else
                ' Start only when stopped, so repeated sets of True leave a running timer
                ' alone.
                If Not (Me.tmrRefresh.Enabled) Then Me.tmrRefresh.Start()
            End If
        End Set
    End Property
    Public Property StatusText() As String
        Get
            Return m_StatusText
        End Get
        Set(ByVal Value As String)
            m_StatusText = Value
            ' While the timer runs, its next tick draws the new text, so only the text-driven
            ' mode invalidates here.
            If Not (Me.OccasionalUpdate) Then
                Invalidate()
            End If
        End Set
    End Property

    Private Function MeasureCurrentFont() As SizeF
        Dim g As Graphics = Me.CreateGraphics()
        Dim sz As SizeF = g.MeasureString("La", Me.Font)
        g.Dispose()
        Return sz
    End Function

    Protected Overrides Sub OnFontChanged(ByVal e As System.EventArgs)
        m_TextSize = Me.MeasureCurrentFont()
        MyBase.OnFontChanged(e)
    End Sub

    '-- when we paint, we draw the background and text, that's all. 
    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        e.Graphics.TextRenderingHint = Drawing.Text.TextRenderingHint.AntiAlias
        ' Black fill replaces the skipped background erase.
        e.Graphics.FillRectangle(Brushes.Black, e.ClipRectangle)
        '-- we use gold-brushes for now 
        e.Graphics.DrawString(m_StatusText, Me.Font, Brushes.Gold, _
          10.0!, (Me.DisplayRectangle.Height - m_TextSize.Height) / 2.0!)
    End Sub

    '-- fires every 150 ms 
    Protected Sub OnLabelUpdate(ByVal sender As Object, ByVal e As System.Timers.ElapsedEventArgs) Handles tmrRefresh.Elapsed
        Invalidate()
    End Sub

End Class
