''' <summary>
''' Holds an off-screen bitmap. Callers draw into it through Store and then copy it to a control
''' with Paint.
''' </summary>
Friend Class DBLBuffering
     'This class controls the Double buffering

     'private declarations 
     Private P_Canvas As System.Drawing.Bitmap

     Private m_Smoothing As System.Drawing.Drawing2D.SmoothingMode = System.Drawing.Drawing2D.SmoothingMode.Default

#Region "Public propertyies"
     Public Property Canvas() As System.Drawing.Bitmap
         Get
             Return P_Canvas
         End Get
         Set(ByVal value As System.Drawing.Bitmap)
             P_Canvas = value
         End Set
     End Property

     Public Property Smoothing() As System.Drawing.Drawing2D.SmoothingMode
        Get
             Return m_Smoothing
         End Get
         Set(ByVal value As System.Drawing.Drawing2D.SmoothingMode)
             m_Smoothing = value
         End Set
     End Property
#End Region


     Public Sub New(ByVal CanvasWidth As Integer, ByVal CanvasHeight As Integer)
         'create a new bitmap
         P_Canvas = New Bitmap(CanvasWidth, CanvasHeight)
     End Sub

     ''' <summary>
     ''' Each call returns a new Graphics, which the caller must dispose.
     ''' </summary>
     Public Function Store() As Graphics
         'get a graphics object for the canvas
         Return Graphics.FromImage(P_Canvas)
     End Function

     Public Sub Paint(ByVal Where As Object)
         'create backbuffer
         Dim Back As Graphics = Where.CreateGraphics
         Back.SmoothingMode = Smoothing
         'just copy the canvas to the back buffer then Paint from back buffer to device
         Back.DrawImage(P_Canvas, 0, 0)
         Back.Dispose()
     End Sub

     ''' <summary>
     ''' After this call the canvas must not be used through Store or Paint.
     ''' </summary>
     Public Sub Dispose()
         'just dispose the canvas
         P_Canvas.Dispose()
     End Sub

 End Class
