' Presents the app's settings as check boxes plus a root-text field and saves each change as soon
' as it is made. DisplayOptions loads the stored values into the controls while the populatingForm
' flag is set, so the change handlers skip saving during that load and only react to user edits.
' Load lays out the controls and turns on the input panel, Closing turns it off, and Closed
' returns control to the main form with the logo refreshed.
Imports OpenNETCF.WinAPI

Public Class appOptions

    ''' <summary>
    ''' True only while DisplayOptions is setting control values. Each change handler checks it so
    ''' that loading stored settings does not write them straight back.
    ''' </summary>
    Private populatingForm As Boolean

    Private hook As MessageHook

    Private Sub appOptions_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.Text = "PocketRx"

        PositionFrame1Fields()

        ' Turn on inputpanel control support
        InputPanel1.Enabled = True

    End Sub

    ''' <summary>
    ''' The main form's logo is refreshed before it is shown, so a logo setting changed here takes
    ''' effect on return. Focus then goes to its tree view.
    ''' </summary>
    Private Sub appOptions_Closed(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Closed

        'Show the main form.
        Globals.MainForm.RefreshLogo()
        Globals.MainForm.Show()


        Globals.MainForm.TreeViewCtl1.Focus()

    End Sub

    ''' <summary>
    ''' Call this after the form is created so the controls reflect stored settings. Each check box
    ''' is set from AppSupport: the three prompt boxes use the same keys that their handlers later
    ''' pass to SavePromptWarnSetting.
    ''' </summary>
    Public Sub DisplayOptions()

        populatingForm = True

        ' Set respective check fields.
        If AppSupport.ShowStatusBar() Then
            ckShowStatusBar.Checked = True
        Else
            ckShowStatusBar.Checked = False
        End If

        If AppSupport.ShowLogo() Then
            ckShowLogo.Checked = True
        Else
            ckShowLogo.Checked = False
        End If

        If AppSupport.WarningRequiredForPrompt("Delete_Item") Then
            ckDeletePrompt.Checked = True
        Else
            ckDeletePrompt.Checked = False
        End If

        If AppSupport.WarningRequiredForPrompt("Recreate_Take_Reminder") Then
            ckRecreatePOOMPrompt.Checked = True
        Else
            ckRecreatePOOMPrompt.Checked = False
        End If

        If AppSupport.WarningRequiredForPrompt("Delete_Take_Reminder") Then
            ckDeletePOOMPrompt.Checked = True
        Else
            ckDeletePOOMPrompt.Checked = False
        End If

        ' Paint root text.
        lblRootText.Text = AppSupport.GetRootText()


        ' Cleared only after every control is set. If it were cleared earlier, the remaining
        ' assignments would fire the save handlers.
        populatingForm = False

    End Sub
    ''' <summary>
    ''' Places the headings and their controls in display order, passing an increasing third
    ''' argument from 1 to 9. The root text label uses 200 as its last argument where the others use
    ''' 300.
    ''' </summary>
    Private Sub PositionFrame1Fields()

        modDialog.PositionField(nmRootText, "n", 1, 0, 1, 3, 300)
        modDialog.PositionField(lblRootText, "n", 2, 0, 1, 3, 200)

        modDialog.PositionField(nmDisplayOptions, "n", 3, 0, 1, 3, 300)
        modDialog.PositionField(ckShowStatusBar, "n", 4, 0, 1, 3, 300)
        modDialog.PositionField(ckShowLogo, "n", 5, 0, 1, 3, 300)

        modDialog.PositionField(nmPromptBefore, "n", 6, 0, 1, 3, 300)
        modDialog.PositionField(ckDeletePrompt, "n", 7, 0, 1, 3, 300)
        modDialog.PositionField(ckRecreatePOOMPrompt, "n", 8, 0, 1, 3, 300)
        modDialog.PositionField(ckDeletePOOMPrompt, "n", 9, 0, 1, 3, 300)

    End Sub

    Private Sub ShowFrame(ByVal aFrame As Panel, ByVal X As Integer, ByVal Y As Integer)

        Frame1.Visible = False

        aFrame.Location = New Point(X, Y)

    End Sub

    Private Sub ckShowStatusBar_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckShowStatusBar.CheckStateChanged

        If Not populatingForm Then

            ' Save the status bar setting.
            AppSupport.SaveStatusBarSetting(ckShowStatusBar.Checked)

        End If

    End Sub

    Private Sub ckShowLogo_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckShowLogo.CheckStateChanged

        If Not populatingForm Then

            ' Save the logo setting.
            AppSupport.SaveLogoSetting(ckShowLogo.Checked)

        End If


    End Sub

    Private Sub ckDeletePrompt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckDeletePrompt.CheckStateChanged

        If Not populatingForm Then

            ' Save the Delete warning prompt.
            AppSupport.SavePromptWarnSetting("Delete_Item", ckDeletePrompt.Checked)
        End If

    End Sub

    Private Sub ckRecreatePOOMPrompt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckRecreatePOOMPrompt.CheckStateChanged

        If Not populatingForm Then

            ' Save the Recreate warning prompt.
            AppSupport.SavePromptWarnSetting("Recreate_Take_Reminder", ckRecreatePOOMPrompt.Checked)
        End If

    End Sub

    Private Sub ckDeletePOOMPrompt_CheckStateChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles ckDeletePOOMPrompt.CheckStateChanged

        If Not populatingForm Then

            ' Save the Delete warning prompt.
            AppSupport.SavePromptWarnSetting("Delete_Take_Reminder", ckDeletePOOMPrompt.Checked)
        End If

    End Sub

    ''' <summary>
    ''' Saves the edited root text and copies it onto the main tree's first node at once. This
    ''' expects the tree to hold at least one node.
    ''' </summary>
    Private Sub lblRootText_Validated(ByVal sender As Object, ByVal e As System.EventArgs) Handles lblRootText.Validated

        If Not populatingForm Then

            ' Save the root text.
            AppSupport.SaveRootText(lblRootText.Text)
            Globals.MainForm.TreeViewCtl1.Nodes(0).Text = lblRootText.Text

        End If

    End Sub

    Private Sub appOptions_Closing(ByVal sender As Object, ByVal e As System.ComponentModel.CancelEventArgs) Handles MyBase.Closing

        ' Disable the inputpanel control. 
        InputPanel1.Enabled = False
    End Sub

    ''' <summary>
    ''' Marks the help request as handled. It then opens the options section of the help page found
    ''' in the same directory as the running assembly.
    ''' </summary>
    Public Sub HelpHandler(ByVal sender As Object, ByVal e As HelpEventArgs)
        e.bHandled = True
        Core.CreateProcess("peghelp.exe", System.IO.Path.GetDirectoryName(System.Reflection.Assembly.GetExecutingAssembly.GetName.CodeBase) + "\pocketrx.htm#options")

    End Sub

End Class
