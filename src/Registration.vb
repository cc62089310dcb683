' Lets a trial user register by entering an email address and a 16-digit hexadecimal key, or shows
' that the copy is already registered. On load it hides the main form and picks one of two panels
' from LicenseSupport.gIsTrial. Continue validates the input and calls
' LicenseSupport.RegisterApplication. On success it saves the email, clears the shared trial and
' expired flags, and switches to the registered panel. Closing reads gIsExpired: it either hides
' this form and returns to the main form, or closes the main form.
Imports System.Runtime.InteropServices
Imports Microsoft.WinCE
Imports Microsoft.WindowsCE.Forms
Imports OpenNETCF
Imports System.IO

Partial Public Class Registration

    Dim hook As MessageHook

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call
    End Sub

    Private Sub Registration_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The main form stays hidden while this form is up; Registration_Closing shows it again
        ' unless the trial has expired.
        Globals.MainForm.Hide()

        SetupPocketRxLogo()
        SetupZalveniaLogo()


        ' Each setup routine shows its own panel and hides the other, so exactly one panel is
        ' visible.
        If LicenseSupport.gIsTrial Then
            setupPleaseRegisterPanel()
        Else
            SetupRegisteredPanel()
        End If

        Dim bExceptionOccurred As Boolean = False
        Try
            bExceptionOccurred = True
        Catch ex As Exception
            bExceptionOccurred = True
        End Try

        If bExceptionOccurred Then
        End If
    End Sub

    Sub SetupPocketRxLogo()
        ImageCtl2.Visible = True
    End Sub

    Sub SetupZalveniaLogo()
        ' ImageCtl1 is resized and pinned to the bottom-right corner only when registered. For
        ' example, a form height of 268 gives Top = 268 - 46 - 1 = 221.
        If Not LicenseSupport.gIsTrial Then
            ImageCtl1.Visible = False
            ImageCtl1.Height = 46
            ImageCtl1.Width = 240
            ImageCtl1.Top = Height - 46 - 1
            ImageCtl1.Left = Width - 240
        End If
        ImageCtl1.Visible = True
    End Sub

    Sub setupPleaseRegisterPanel()
        ' The expired flag only changes the prompt wording; the panel layout is the same either
        ' way.
        If LicenseSupport.gIsExpired Then
            Label5.Text = "The trial has ended! To purchase, please visit"
        Else
            Label5.Text = "To purchase, please visit"
        End If
        lblThankYou.Visible = False
        Button1.Enabled = True
        Button1.Visible = False
        pnlPleaseRegister.SendToBack()
        pnlPleaseRegister.Visible = True
        pnlRegistered.Visible = False
        InputPanel1.Enabled = True

    End Sub

    Sub SetupRegisteredPanel()
        lblThankYou.Visible = False
        Button1.Enabled = True
        Button1.Visible = False
        lblProductKey.Text = "Registered"
        lblEmail.Text = LicenseSupport.GetOwnerEmail()
        pnlRegistered.SendToBack()
        pnlPleaseRegister.Visible = False
        pnlRegistered.Visible = True
        InputPanel1.Enabled = False
    End Sub
    Private Sub cmdContinue_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles cmdContinue.Click
        Dim bInvalidInput As Boolean = False

        If isValidEmail(editEmail.Text) Then
            ' Only the combined length of the four boxes is checked, not the length of each box.
            Dim key As String = key1.Text + key2.Text + key3.Text + key4.Text

            If Len(key) = 16 Then
                Try
                    ' Prefixing "&H" makes CLng parse the text as hexadecimal, so any non-hex
                    ' character raises InvalidCastException. The converted value itself is not
                    ' used.
                    Dim l As Long = CLng("&H" + key)
                Catch ex As InvalidCastException
                    bInvalidInput = True
                End Try
                If Not bInvalidInput Then
                    ' Both flags are cleared here, so a later close takes the hide-and-return path
                    ' in Registration_Closing.
                    If LicenseSupport.RegisterApplication(key) Then
                        LicenseSupport.SaveOwnerEmail(editEmail.Text)
                        LicenseSupport.gIsTrial = False
                        LicenseSupport.gIsExpired = False
                        SetupRegisteredPanel()
                        lblThankYou.Visible = True
                        Button1.Enabled = True
                        Button1.Visible = True
                        ' Called again now that gIsTrial is False, so the logo moves to its
                        ' registered position.
                        SetupZalveniaLogo()
                    Else
                        bInvalidInput = True '' Registration failed because the key is invalid
                    End If
                End If
            Else
                bInvalidInput = True  '' Length is invalid for license key
            End If
        Else
            bInvalidInput = True ''Email is invalid
        End If

        ' One message covers every failure: a bad email, a wrong key length, non-hex text, or a
        ' key that was rejected.
        If bInvalidInput Then
            MsgBox("The Key or Email you have entered is invalid. For assistance registering your application, please contact Zalvenia via email at support@vendor.example.", MsgBoxStyle.OKOnly, "Invalid Key or Email")
        End If
    End Sub

    Private Function isValidEmail(ByVal eml As String) As Boolean
        Dim bValid As Boolean = False
        ' This is a loose check: any non-empty text containing both "@" and "." in any order
        ' passes, so even ".@" is accepted.
        If Len(eml) > 0 Then
            If eml.IndexOf("@") <> -1 AndAlso eml.IndexOf(".") <> -1 Then
                bValid = True
            End If
        End If

        Return bValid
    End Function

    Private Sub Registration_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed
    End Sub

    Private Sub Registration_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) _
                   Handles MyBase.Closing
        If Not LicenseSupport.gIsExpired Then
            InputPanel1.Enabled = False
            ' Cancelling keeps the form alive so it can be shown again later; it is only hidden.
            e.Cancel = True

            Globals.MainForm.RefreshLogo()
            Globals.MainForm.Show()
            Globals.MainForm.TreeViewCtl1.Focus()

            Me.Hide()
        Else
            Globals.MainForm.Close()
        End If

    End Sub

    Private Sub Button1_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles Button1.Click
        ' Close raises Registration_Closing, so this button follows the same return path as any
        ' other close.
        Close()
    End Sub

    Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        ' Marks the help request handled, then opens the registration section of the help page
        ' with peghelp.exe. The page path is built from the running assembly's directory.
        e.bHandled = True

        OpenNETCF.WinAPI.Core.CreateProcess(
              "peghelp.exe",
            Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly().GetName().CodeBase) & "\pocketrx.htm#registration")
    End Sub

    ''''''''''''''''''''''''''''''''''''''''
    '' End of Custom Code
    '''''''''''''''''''''''''''''''''''''''''

End Class
