''' <summary>
''' A control that draws one black line between two stored endpoints and sizes itself to the
''' endpoints' bounding box. Each endpoint or Bds setter stores the value and calls Refresh, which
''' recomputes the bounds with SetLocAndSize before repainting. OnPaint draws from the endpoints,
''' shifted by the control's position into its own coordinates.
''' </summary>
Public Class Line
    Inherits System.Windows.Forms.Control

#Region "Declare"
    Private m_x1 As Integer, _
    m_x2 As Integer, _
    m_y1 As Integer, _
    m_y2 As Integer

#End Region

#Region "Properties"

    Public Property Bds() As Rectangle
        Get
            Bds = New Rectangle(m_x1, m_y1, m_x2 - m_x1, m_y2 - m_y1)
        End Get
        Set(ByVal Value As Rectangle)
            ' Bds turns a rectangle into a horizontal line along its bottom edge: (10,20,50,15)
            ' gives x1 8, x2 59 and both y values 35.
            m_x1 = Value.Left - 2
            m_y1 = Value.Bottom
            m_x2 = Value.Right - 1
            m_y2 = Value.Bottom

            Me.Refresh()
        End Set
    End Property

    Public Property X1() As Integer
        Get
            X1 = m_x1
        End Get
        Set(ByVal Value As Integer)
            m_x1 = Value

            Me.Refresh()
        End Set
    End Property

    Public Property Y1() As Integer
        Get
            Y1 = m_y1
        End Get
        Set(ByVal Value As Integer)
            m_y1 = Value

            Me.Refresh()
        End Set
    End Property

    Public Property X2() As Integer
        Get
            X2 = m_x2
        End Get
        Set(ByVal Value As Integer)
            m_x2 = Value

            Me.Refresh()
        End Set
    End Property

    Public Property Y2() As Integer
        Get
            Y2 = m_y2
        End Get
        Set(ByVal Value As Integer)
            m_y2 = Value

            Me.Refresh()
        End Set
    End Property

#End Region

#Region "Contructer"

    ''' <summary>
    ''' The parameterless constructor leaves every endpoint at zero and does not size the control
    ''' until a property is set.
    ''' </summary>
    Public Sub New()

    End Sub

    Public Sub New(ByVal x1 As Integer, ByVal y1 As Integer, ByVal x2 As Integer, ByVal y2 As Integer)

        m_x1 = x1
        m_y1 = y1
        m_x2 = x2
        m_y2 = y2

        SetLocAndSize()

    End Sub

#End Region

#Region "Methods"

    Protected Overrides Sub OnPaint(ByVal e As System.Windows.Forms.PaintEventArgs)

        Dim obPen As New Pen(Drawing.Color.Black)

        If (Me.Visible) Then
            If Not (IsNothing(e)) Then
                If Not (IsNothing(e.Graphics)) Then
                    ' Endpoints are in the parent's coordinates, so subtracting Left and Top draws
                    ' the line (8,35)-(59,35) from (0,0) to (51,0).
                    e.Graphics.DrawLine(obPen, m_x1 - Left, m_y1 - Top, _
                                             m_x2 - Left, m_y2 - Top)
                End If
            End If
        End If
        obPen.Dispose()

    End Sub

    Public Overrides Sub Refresh()


        SetLocAndSize()

        If (Me.Visible) Then
            MyBase.Refresh()
        End If


    End Sub

    Private Sub SetLocAndSize()

        ' Bounds include both endpoints, hence the +1. The line (8,35)-(59,35) makes a control at
        ' (8,35) that is 52 wide and 1 high.
        If m_x1 > m_x2 Then
            Left = m_x2
            Width = m_x1 - m_x2 + 1
        Else
            Left = m_x1
            Width = m_x2 - m_x1 + 1
        End If
        If m_y1 > m_y2 Then
            Top = m_y2
            Height = m_y1 - m_y2 + 1
        Else
            Top = m_y1
            Height = m_y2 - m_y1 + 1
        End If

    End Sub

#End Region

End Class
