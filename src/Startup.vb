''' <summary>
''' Shows a message and stops if the device clock is earlier than a fixed cutoff; otherwise builds
''' the main form and shared clipboard, then runs the form.
''' </summary>
Module Startup

    Public Sub Main()
        If Now < #8/1/2003# Then
            MsgBox("The date on your device is set incorrectly.  Please set the date on your device before running PocketRx.", MsgBoxStyle.OKOnly, "PocketRx")
        Else
            MainForm = New frmDisplayXML
            gClipBoard = New ClipBoard
            System.Windows.Forms.Application.Run(MainForm)
        End If
    End Sub

End Module
