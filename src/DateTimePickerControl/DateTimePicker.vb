Namespace DateTimePickerControl
''' <summary>
''' The program's date picker: a Windows Forms date picker whose Format takes the program's
''' DateTimePickerFormat, and whose Drop opens the calendar at once.
''' </summary>
Public Class DateTimePicker
    Inherits System.Windows.Forms.DateTimePicker

    Public Shadows Property Format() As DateTimePickerFormat
        Get
            If MyBase.Format = System.Windows.Forms.DateTimePickerFormat.Short Then Return DateTimePickerFormat.Short
            Return DateTimePickerFormat.Long
        End Get
        Set(ByVal Value As DateTimePickerFormat)
            If Value = DateTimePickerFormat.Short Then
                MyBase.Format = System.Windows.Forms.DateTimePickerFormat.Short
            Else
                MyBase.Format = System.Windows.Forms.DateTimePickerFormat.Long
            End If
        End Set
    End Property

    ''' <summary>Opens the calendar, as a tap on the picker's arrow at its right edge does.</summary>
    Public Sub Drop()
        OnMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, ClientSize.Width - 2 - System.Windows.Forms.SystemInformation.VerticalScrollBarWidth \ 2, ClientSize.Height \ 2, 0))
    End Sub

    ''' <summary>A hidden picker takes its open calendar with it, as a tap on the picker off its arrow does.</summary>
    Protected Overrides Sub OnVisibleChanged(ByVal e As EventArgs)
        MyBase.OnVisibleChanged(e)
        If Not Visible Then OnMouseDown(New System.Windows.Forms.MouseEventArgs(System.Windows.Forms.MouseButtons.Left, 1, 0, 0, 0))
    End Sub
End Class
End Namespace
