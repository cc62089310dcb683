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

    ''' <summary>Opens the calendar, as the F4 key does.</summary>
    Public Sub Drop()
        OnKeyDown(New System.Windows.Forms.KeyEventArgs(System.Windows.Forms.Keys.F4))
    End Sub
End Class
End Namespace
