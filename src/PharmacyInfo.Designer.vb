Partial Class PharmacyInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpProperties As System.Windows.Forms.TabPage
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents multiLineEditBox As System.Windows.Forms.TextBox
    Friend WithEvents editBox As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tpNotes As System.Windows.Forms.TabPage
    Friend WithEvents Notes As System.Windows.Forms.TextBox
    Friend WithEvents StatBarFrame As System.Windows.Forms.Panel
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents pbStatusBar As System.Windows.Forms.PictureBox
    Friend WithEvents pbPocketRx As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatBarName As System.Windows.Forms.Label
    Friend WithEvents btnCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents lblWebsite As System.Windows.Forms.Label
    Friend WithEvents lblFax As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents lblTelephone As System.Windows.Forms.Label
    Friend WithEvents lblPharmacist As System.Windows.Forms.Label
    Friend WithEvents lblPharmacyID As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.Panel

    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu()
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpProperties = New System.Windows.Forms.TabPage
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.lblWebsite = New System.Windows.Forms.Label
        Me.lblFax = New System.Windows.Forms.Label
        Me.lblAddress = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.multiLineEditBox = New System.Windows.Forms.TextBox
        Me.editBox = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.lblTelephone = New System.Windows.Forms.Label
        Me.lblPharmacist = New System.Windows.Forms.Label
        Me.lblPharmacyID = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.tpNotes = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Notes = New System.Windows.Forms.TextBox
        Me.StatBarFrame = New System.Windows.Forms.Panel
        Me.lblColon = New System.Windows.Forms.Label
        Me.pbStatusBar = New System.Windows.Forms.PictureBox
        Me.pbPocketRx = New System.Windows.Forms.PictureBox
        Me.lblStatBarName = New System.Windows.Forms.Label
        Me.btnCut = New System.Windows.Forms.ToolBarButton
        Me.btnPaste = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnCopy = New System.Windows.Forms.ToolBarButton
        Me.btnUndo = New System.Windows.Forms.ToolBarButton
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.StatBarFrame.Visible = False
        Me.lblColon.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColon.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblColon.Width = 8
        Me.lblColon.Text = ":"
        Me.lblStatBarName.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatBarName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.ToolBar1.Buttons.Add(Me.btnCut)
        Me.ToolBar1.Buttons.Add(Me.btnCopy)
        Me.ToolBar1.Buttons.Add(Me.btnPaste)
        Me.ToolBar1.Buttons.Add(Me.btnUndo)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PocketRx"
        Me.StatBarFrame.Parent = Me
        Me.VScroll1.Parent = Me
        Me.TabControl1.Parent = Me
        Me.ToolBar1.Parent = Me
        Me.lblColon.Parent = Me.StatBarFrame
        Me.pbStatusBar.Parent = Me.StatBarFrame
        Me.pbPocketRx.Parent = Me.StatBarFrame
        Me.lblStatBarName.Parent = Me.StatBarFrame
        Me.TabControl1.Font = m_fntReg
        Me.tpProperties.Text = "Properties"
        Me.Label7.Font = m_fntReg
        Me.Label7.Text = "Website:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label6.Font = m_fntReg
        Me.Label6.Text = "Fax:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblWebsite.Font = m_fntReg
        Me.lblFax.Font = m_fntReg
        Me.lblAddress.Font = m_fntReg
        Me.Label5.Font = m_fntReg
        Me.Label5.Text = "Telephone:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label4.Font = m_fntReg
        Me.Label4.Text = "Pharmacist:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label3.Font = m_fntReg
        Me.Label3.Text = "Pharmacy ID:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label2.Font = m_fntReg
        Me.Label2.Text = "Address:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.multiLineEditBox.Visible = False
        Me.multiLineEditBox.Font = m_fntReg
        Me.multiLineEditBox.Multiline = True
        Me.editBox.Visible = False
        Me.editBox.Font = m_fntReg
        Me.lblID.Visible = False
        Me.lblTelephone.Font = m_fntReg
        Me.lblPharmacist.Font = m_fntReg
        Me.lblPharmacyID.Font = m_fntReg
        Me.Label1.Font = m_fntBld
        Me.Label1.Text = "Pharmacy:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblName.Font = m_fntReg
        Me.lblName.Text = "Pharmacy"
        Me.tpNotes.Text = "Notes"
        Me.Notes.Font = m_fntReg
        Me.Notes.Multiline = True
        Me.Notes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        Me.tpProperties.Parent = Me.TabControl1
        Me.tpNotes.Parent = Me.TabControl1
        Me.Frame1.Parent = Me.tpProperties
        Me.Frame2.Parent = Me.tpNotes
        Me.Frame1.Visible = False
        Me.Label7.Parent = Me.Frame1
        Me.Label6.Parent = Me.Frame1
        Me.lblWebsite.Parent = Me.Frame1
        Me.lblFax.Parent = Me.Frame1
        Me.lblAddress.Parent = Me.Frame1
        Me.Label5.Parent = Me.Frame1
        Me.Label4.Parent = Me.Frame1
        Me.Label3.Parent = Me.Frame1
        Me.Label2.Parent = Me.Frame1
        Me.multiLineEditBox.Parent = Me.Frame1
        Me.editBox.Parent = Me.Frame1
        Me.lblID.Parent = Me.Frame1
        Me.lblTelephone.Parent = Me.Frame1
        Me.lblPharmacist.Parent = Me.Frame1
        Me.lblPharmacyID.Parent = Me.Frame1
        Me.Label1.Parent = Me.Frame1
        Me.lblName.Parent = Me.Frame1
        Me.Frame2.Visible = False
        Me.Notes.Parent = Me.Frame2
        Me.InputPanel1.Enabled = True
        Me.m_Tmr = New System.Windows.Forms.Timer
        Me.m_Tmr.Enabled = False
        Me.m_Tmr.Interval = 1000
    End Sub

End Class
