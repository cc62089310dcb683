Option Strict Off
Option Explicit On
Partial Class appOptions
#Region "Windows Form Designer generated code "
    Inherits System.Windows.Forms.Form
    Public Sub New()
        MyBase.New()
        'This call is required by the Windows Form Designer.
        InitializeComponent()
    End Sub
    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal Disposing As Boolean)
        MyBase.Dispose(Disposing)
    End Sub
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents nmDisplayOptions As System.Windows.Forms.Label
    Friend WithEvents ckShowLogo As System.Windows.Forms.CheckBox
    Friend WithEvents nmPromptBefore As System.Windows.Forms.Label
    Friend WithEvents ckDeletePrompt As System.Windows.Forms.CheckBox
    Friend WithEvents ckRecreatePOOMPrompt As System.Windows.Forms.CheckBox
    Friend WithEvents ckShowStatusBar As System.Windows.Forms.CheckBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents nmRootText As System.Windows.Forms.Label
    Friend WithEvents lblRootText As System.Windows.Forms.TextBox
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents ckDeletePOOMPrompt As System.Windows.Forms.CheckBox
    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.Frame1 = New System.Windows.Forms.Panel()
        Me.nmRootText = New System.Windows.Forms.Label()
        Me.lblRootText = New System.Windows.Forms.TextBox()
        Me.ckDeletePOOMPrompt = New System.Windows.Forms.CheckBox()
        Me.ckRecreatePOOMPrompt = New System.Windows.Forms.CheckBox()
        Me.ckDeletePrompt = New System.Windows.Forms.CheckBox()
        Me.nmPromptBefore = New System.Windows.Forms.Label()
        Me.ckShowLogo = New System.Windows.Forms.CheckBox()
        Me.ckShowStatusBar = New System.Windows.Forms.CheckBox()
        Me.nmDisplayOptions = New System.Windows.Forms.Label()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel()
        Me.Frame1.Controls.Add(Me.ckDeletePOOMPrompt)
        Me.Frame1.Controls.Add(Me.ckRecreatePOOMPrompt)
        Me.Frame1.Controls.Add(Me.ckDeletePrompt)
        Me.Frame1.Controls.Add(Me.nmPromptBefore)
        Me.Frame1.Controls.Add(Me.ckShowLogo)
        Me.Frame1.Controls.Add(Me.ckShowStatusBar)
        Me.Frame1.Controls.Add(Me.nmDisplayOptions)
        Me.Frame1.Controls.Add(Me.nmRootText)
        Me.Frame1.Controls.Add(Me.lblRootText)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Size = New System.Drawing.Size(224, 256)
        Me.nmRootText.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.nmRootText.Size = New System.Drawing.Size(184, 16)
        Me.nmRootText.Text = "Description"
        Me.lblRootText.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblRootText.Location = New System.Drawing.Point(0, 16)
        Me.lblRootText.Size = New System.Drawing.Size(224, 20)
        Me.lblRootText.Text = ""
        Me.ckDeletePOOMPrompt.Location = New System.Drawing.Point(0, 184)
        Me.ckDeletePOOMPrompt.Size = New System.Drawing.Size(208, 24)
        Me.ckDeletePOOMPrompt.Text = "Deleting Pocket Outlook items."
        Me.ckRecreatePOOMPrompt.Location = New System.Drawing.Point(0, 160)
        Me.ckRecreatePOOMPrompt.Size = New System.Drawing.Size(208, 24)
        Me.ckRecreatePOOMPrompt.Text = "Recreating Pocket Outlook Items."
        Me.ckDeletePrompt.Location = New System.Drawing.Point(0, 136)
        Me.ckDeletePrompt.Size = New System.Drawing.Size(208, 24)
        Me.ckDeletePrompt.Text = "Deleting PocketRx Items."
        Me.nmPromptBefore.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.nmPromptBefore.Location = New System.Drawing.Point(0, 120)
        Me.nmPromptBefore.Size = New System.Drawing.Size(184, 16)
        Me.nmPromptBefore.Text = "Prompt Before"
        Me.ckShowLogo.Location = New System.Drawing.Point(0, 88)
        Me.ckShowLogo.Size = New System.Drawing.Size(208, 24)
        Me.ckShowLogo.Text = "Show logo on main screen."
        Me.ckShowStatusBar.Location = New System.Drawing.Point(0, 64)
        Me.ckShowStatusBar.Size = New System.Drawing.Size(208, 24)
        Me.ckShowStatusBar.Text = "Show status bar on edit screens."
        Me.nmDisplayOptions.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.nmDisplayOptions.Location = New System.Drawing.Point(0, 48)
        Me.nmDisplayOptions.Size = New System.Drawing.Size(184, 16)
        Me.nmDisplayOptions.Text = "Display Options"
        Me.Controls.Add(Me.Frame1)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Options"
    End Sub
#End Region
End Class
