''' <summary>
''' A numeric up-down control that shows an integer with an up and a down arrow button on its right
''' edge. Value, Minimum and Maximum keep the value inside the range and raise ValueChanged on each
''' change, and Text reads and writes the same value as a string. Painting is double-buffered:
''' OnPaint draws everything into a bitmap that is rebuilt only when the size changes, then copies
''' it to the screen. OnMouseUp steps the value when the button strip is tapped.
''' </summary>
Public Class NUpDownControl
    Inherits Control

#Region "Declaration"

    Event ValueChanged(ByVal sender As Object, ByVal e As EventArgs)
    Private m_Bmp As Bitmap
    Private m_Graphics As Graphics
    Private m_BrushFrame As SolidBrush, m_PenFrame As Pen, m_BrushFore As SolidBrush
    Private m_BrushDisabled As SolidBrush
    Private ArrPtsUp(2), ArrPtsDown(2) As Point
    Private m_Value As Integer = 0, m_Minimum As Integer = 0, m_Maximum As Integer = 100

#End Region

#Region "Value, Maximum, Minimum Properties"
    Property Value() As Integer
        Get
            Value = m_Value
        End Get
        Set(ByVal Value As Integer)
            ' Out-of-range values are dropped silently and raise no event, so a tap on the up
            ' button at Maximum changes nothing.
            If Value >= Minimum And Value <= Maximum Then
                m_Value = Value
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Overrides Property Text() As String
        Get
            Return m_Value.ToString()
        End Get
        Set(ByVal Value As String)
            ' CInt on text that is not a number throws rather than leaving Value unchanged.
            Me.Value = CInt(Value)
        End Set
    End Property

    Public Property Maximum() As Integer
        Get
            Maximum = m_Maximum
        End Get
        Set(ByVal Value As Integer)
            ' Lowering Maximum below the current value pulls the value down to it and raises
            ' ValueChanged. Minimum does the same in the upward direction.
            m_Maximum = Value
            If Me.Value > Value Then
                m_Value = Value
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property

    Public Property Minimum() As Integer
        Get
            Minimum = m_Minimum
        End Get
        Set(ByVal Value As Integer)
            m_Minimum = Value
            If Me.Value < Value Then
                m_Value = Value
                Invalidate()
                RaiseEvent ValueChanged(Me, EventArgs.Empty)
            End If
        End Set
    End Property
#End Region


    Public Sub New()
        Font = New Font("Tahoma", 9, FontStyle.Bold)
    End Sub


#Region "Override and Painting routine"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)
        CreateMemoryBitmap()
        CreateGDIObjects()
        ' Clearing to BackColor first covers every pixel of the bitmap, which is why
        ' OnPaintBackground can skip the default erase.
        m_Graphics.Clear(BackColor)
        Dim StrSizePaint As Size = m_Graphics.MeasureString(Me.Text, Font).ToSize
        'UnDisable Painting
        If Enabled = True Then
            ' The text starts 4 pixels in and is centred vertically using its measured height.
            m_Graphics.DrawString(Me.Text, Font, m_BrushFore, 4, (Height - StrSizePaint.Height) / 2)
        Else
            m_Graphics.DrawString(Me.Text, Font, m_BrushDisabled, 4, (Height - StrSizePaint.Height) / 2)
        End If
        'Draw Rectangle Button Border on
        m_Graphics.DrawRectangle(m_PenFrame, Width - 13, 0, 12, Height \ 2 - 1)
        'Draw Rectangle Button Border down
        m_Graphics.DrawRectangle(m_PenFrame, Width - 13, Height \ 2, 12, Height \ 2)
        'fill Arrow Up
        m_Graphics.FillPolygon(m_BrushFrame, ArrPtsUp)
        'FillArrow Down
        m_Graphics.FillPolygon(m_BrushFrame, ArrPtsDown)
        'Draw Rectangle Control Border
        m_Graphics.DrawRectangle(m_PenFrame, 0, 0, Width - 1, Height - 1)

        e.Graphics.DrawImage(m_Bmp, 0, 0)
    End Sub

    Protected Overrides Sub OnPaintBackground(ByVal e As System.Windows.Forms.PaintEventArgs)
        'prevent paint form default
    End Sub

    Private Sub CreateMemoryBitmap()
        'Create Graphics Area in Memory
        If m_Bmp Is Nothing OrElse m_Bmp.Width <> Width OrElse _
        m_Bmp.Height <> Height Then
            If m_Bmp IsNot Nothing Then m_Graphics.Dispose() : m_Bmp.Dispose()
            m_Bmp = New Bitmap(Width, Height)
            m_Graphics = Graphics.FromImage(m_Bmp)
            'Define Coordonate for Arrow Up
            ArrPtsUp(0).X = Width - 3 : ArrPtsUp(1).X = Width - 7 : ArrPtsUp(2).X = Width - 11
            ArrPtsUp(0).Y = CInt(Height / 4) + 2 : ArrPtsUp(1).Y = ArrPtsUp(0).Y - 5 : ArrPtsUp(2).Y = ArrPtsUp(0).Y
            'Define Coordonate for Arrow Down
            ArrPtsDown(0).X = Width - 3 : ArrPtsDown(1).X = Width - 10 : ArrPtsDown(2).X = Width - 7
            ArrPtsDown(0).Y = CInt(Height / 4) * 3 - 2 : ArrPtsDown(1).Y = ArrPtsDown(0).Y : ArrPtsDown(2).Y = ArrPtsDown(0).Y + 4
        End If
    End Sub

    Private Sub CreateGDIObjects()
        'CreateBrushFrame m_brushFrame
        If m_BrushFrame Is Nothing Then
            m_BrushFrame = New SolidBrush(System.Drawing.SystemColors.WindowFrame)
        End If
        'CreatePenFrame m_PenFrame
        If m_PenFrame Is Nothing Then
            m_PenFrame = New Pen(System.Drawing.SystemColors.WindowFrame)
        End If
        'CreatePenFrame and re-Create Brush if control forecolor change
        If m_BrushFore Is Nothing OrElse Not m_BrushFore.Color.Equals(ForeColor) Then
            If m_BrushFore IsNot Nothing Then m_BrushFore.Dispose()
            m_BrushFore = New SolidBrush(ForeColor)
        End If
        'Create Brush when Control disabled
        If m_BrushDisabled Is Nothing Then
            m_BrushDisabled = New SolidBrush(System.Drawing.SystemColors.GrayText)
        End If

    End Sub

#End Region

#Region " Routine for incrementation and decrementation Buttons "

    Protected Overrides Sub OnMouseUp(ByVal e As System.Windows.Forms.MouseEventArgs)
        MyBase.OnMouseUp(e)
        'Incrementation and decrementation Rectangle Button
        If Enabled = True AndAlso e.X > Width - 12 Then
            'Click on Rectangle Button down
            If e.Y > Height / 2 Then
                Value = (Value - 1)
            Else
                Value = Value + 1
            End If
        End If
    End Sub

#End Region

End Class
