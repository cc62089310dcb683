' Stand-in for Microsoft.WindowsCE.Forms, the device-only library of the Pocket PC: only the
' soft keyboard (InputPanel) that the forms use. A desktop keyboard covers no part of the screen,
' so Bounds is empty; Enabled is kept and EnabledChanged is raised when it changes.
Namespace Microsoft.WindowsCE.Forms

    Public Class InputPanel
        Private m_Enabled As Boolean

        Public Event EnabledChanged As System.EventHandler

        Public Property Enabled() As Boolean
            Get
                Return m_Enabled
            End Get
            Set(ByVal Value As Boolean)
                If Value <> m_Enabled Then
                    m_Enabled = Value
                    RaiseEvent EnabledChanged(Me, System.EventArgs.Empty)
                End If
            End Set
        End Property

        Public ReadOnly Property Bounds() As System.Drawing.Rectangle
            Get
                Return System.Drawing.Rectangle.Empty
            End Get
        End Property
    End Class

End Namespace
