Partial Class PatientInfo
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents tpAllergies As System.Windows.Forms.TabPage
    Friend WithEvents tpMedHist As System.Windows.Forms.TabPage
    Friend WithEvents tpNotes As System.Windows.Forms.TabPage
    Friend WithEvents StatBarFrame As System.Windows.Forms.Panel
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents pbStatusBar As System.Windows.Forms.PictureBox
    Friend WithEvents pbPocketRx As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatBarName As System.Windows.Forms.Label
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents Frame2 As System.Windows.Forms.Panel
    Friend WithEvents Frame3 As System.Windows.Forms.Panel
    Friend WithEvents Frame4 As System.Windows.Forms.Panel
    Friend WithEvents Notes As System.Windows.Forms.TextBox
    Friend WithEvents MedCond As System.Windows.Forms.TextBox
    Friend WithEvents Allergies As System.Windows.Forms.TextBox
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents multiLineEditBox As System.Windows.Forms.TextBox
    Friend WithEvents editBox As System.Windows.Forms.TextBox
    Friend WithEvents lblID As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents lblSex As System.Windows.Forms.Label
    Friend WithEvents lblAddress As System.Windows.Forms.Label
    Friend WithEvents lblDateOfBirth As System.Windows.Forms.Label
    Friend WithEvents lblSSN As System.Windows.Forms.Label
    Friend WithEvents lblTelephone As System.Windows.Forms.Label
    Friend WithEvents lblEmgContact As System.Windows.Forms.Label
    Friend WithEvents lblEmgPhone As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpProperties As System.Windows.Forms.TabPage
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents oCmbInput1 As System.Windows.Forms.ComboBox
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpProperties = New System.Windows.Forms.TabPage
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.oCmbInput1 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblEmgPhone = New System.Windows.Forms.Label
        Me.lblEmgContact = New System.Windows.Forms.Label
        Me.lblAddress = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.multiLineEditBox = New System.Windows.Forms.TextBox
        Me.editBox = New System.Windows.Forms.TextBox
        Me.lblID = New System.Windows.Forms.Label
        Me.lblDateOfBirth = New System.Windows.Forms.Label
        Me.lblSSN = New System.Windows.Forms.Label
        Me.lblTelephone = New System.Windows.Forms.Label
        Me.lblSex = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.tpAllergies = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Allergies = New System.Windows.Forms.TextBox
        Me.tpMedHist = New System.Windows.Forms.TabPage
        Me.Frame3 = New System.Windows.Forms.Panel
        Me.MedCond = New System.Windows.Forms.TextBox
        Me.tpNotes = New System.Windows.Forms.TabPage
        Me.Frame4 = New System.Windows.Forms.Panel
        Me.Notes = New System.Windows.Forms.TextBox
        Me.StatBarFrame = New System.Windows.Forms.Panel
        Me.lblColon = New System.Windows.Forms.Label
        Me.pbStatusBar = New System.Windows.Forms.PictureBox
        Me.pbPocketRx = New System.Windows.Forms.PictureBox
        Me.lblStatBarName = New System.Windows.Forms.Label
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnCut = New System.Windows.Forms.ToolBarButton
        Me.btnCopy = New System.Windows.Forms.ToolBarButton
        Me.btnPaste = New System.Windows.Forms.ToolBarButton
        Me.btnUndo = New System.Windows.Forms.ToolBarButton
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        Me.TabControl1.Controls.Add(Me.tpProperties)
        Me.TabControl1.Controls.Add(Me.tpAllergies)
        Me.TabControl1.Controls.Add(Me.tpMedHist)
        Me.TabControl1.Controls.Add(Me.tpNotes)
        Me.TabControl1.Font = m_fntReg
        '
        'tpProperties
        '
        Me.tpProperties.Controls.Add(Me.Frame1)
        Me.tpProperties.Text = "Properties"
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.oCmbInput1)
        Me.Frame1.Controls.Add(Me.Label8)
        Me.Frame1.Controls.Add(Me.Label7)
        Me.Frame1.Controls.Add(Me.lblEmgPhone)
        Me.Frame1.Controls.Add(Me.lblEmgContact)
        Me.Frame1.Controls.Add(Me.lblAddress)
        Me.Frame1.Controls.Add(Me.Label6)
        Me.Frame1.Controls.Add(Me.Label5)
        Me.Frame1.Controls.Add(Me.Label4)
        Me.Frame1.Controls.Add(Me.Label3)
        Me.Frame1.Controls.Add(Me.multiLineEditBox)
        Me.Frame1.Controls.Add(Me.editBox)
        Me.Frame1.Controls.Add(Me.lblID)
        Me.Frame1.Controls.Add(Me.lblDateOfBirth)
        Me.Frame1.Controls.Add(Me.lblSSN)
        Me.Frame1.Controls.Add(Me.lblTelephone)
        Me.Frame1.Controls.Add(Me.lblSex)
        Me.Frame1.Controls.Add(Me.Label2)
        Me.Frame1.Controls.Add(Me.Label1)
        Me.Frame1.Controls.Add(Me.lblName)
        '
        'oCmbInput1
        '
        Me.oCmbInput1.Visible = False
        Me.oCmbInput1.Font = m_fntReg
        Me.oCmbInput1.Location = New System.Drawing.Point(-100, -100)
        '
        'Label8
        '
        Me.Label8.Font = m_fntReg
        Me.Label8.Text = "Emg Phone:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label7
        '
        Me.Label7.Font = m_fntReg
        Me.Label7.Text = "Emg. Contact:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblEmgPhone
        '
        Me.lblEmgPhone.Font = m_fntReg
        '
        'lblEmgContact
        '
        Me.lblEmgContact.Font = m_fntReg
        '
        'lblAddress
        '
        Me.lblAddress.Font = m_fntReg
        '
        'Label6
        '
        Me.Label6.Font = m_fntReg
        Me.Label6.Text = "Date Of Birth:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label5
        '
        Me.Label5.Font = m_fntReg
        Me.Label5.Text = "SSN:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label4
        '
        Me.Label4.Font = m_fntReg
        Me.Label4.Text = "Telephone:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label3
        '
        Me.Label3.Font = m_fntReg
        Me.Label3.Text = "Address:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'multiLineEditBox
        '
        Me.multiLineEditBox.Visible = False
        Me.multiLineEditBox.Font = m_fntReg
        Me.multiLineEditBox.Location = New System.Drawing.Point(-100, -100)
        Me.multiLineEditBox.Multiline = True
        '
        'editBox
        '
        Me.editBox.Visible = False
        Me.editBox.Font = m_fntReg
        Me.editBox.Location = New System.Drawing.Point(-100, -100)
        '
        'lblID
        '
        Me.lblID.Visible = False
        '
        'lblDateOfBirth
        '
        Me.lblDateOfBirth.Font = m_fntReg
        '
        'lblSSN
        '
        Me.lblSSN.Font = m_fntReg
        '
        'lblTelephone
        '
        Me.lblTelephone.Font = m_fntReg
        '
        'lblSex
        '
        Me.lblSex.Font = m_fntReg
        '
        'Label2
        '
        Me.Label2.Font = m_fntReg
        Me.Label2.Text = "Sex:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'Label1
        '
        Me.Label1.Font = m_fntBld
        Me.Label1.Text = "Patient:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        '
        'lblName
        '
        Me.lblName.Font = m_fntReg
        '
        'tpAllergies
        '
        Me.tpAllergies.Controls.Add(Me.Frame2)
        Me.tpAllergies.Text = "Allergies"
        '
        'Frame2
        '
        Me.Frame2.Controls.Add(Me.Allergies)
        '
        'Allergies
        '
        Me.Allergies.Font = m_fntReg
        Me.Allergies.Multiline = True
        Me.Allergies.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'tpMedHist
        '
        Me.tpMedHist.Controls.Add(Me.Frame3)
        Me.tpMedHist.Text = "Med. Hist."
        '
        'Frame3
        '
        Me.Frame3.Controls.Add(Me.MedCond)
        '
        'MedCond
        '
        Me.MedCond.Font = m_fntReg
        Me.MedCond.Multiline = True
        Me.MedCond.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'tpNotes
        '
        Me.tpNotes.Controls.Add(Me.Frame4)
        Me.tpNotes.Text = "Notes"
        '
        'Frame4
        '
        Me.Frame4.Controls.Add(Me.Notes)
        '
        'Notes
        '
        Me.Notes.Font = m_fntReg
        Me.Notes.Multiline = True
        Me.Notes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'StatBarFrame
        '
        Me.StatBarFrame.Visible = False
        Me.StatBarFrame.Controls.Add(Me.lblColon)
        Me.StatBarFrame.Controls.Add(Me.pbStatusBar)
        Me.StatBarFrame.Controls.Add(Me.pbPocketRx)
        Me.StatBarFrame.Controls.Add(Me.lblStatBarName)
        '
        'lblColon
        '
        Me.lblColon.Font = New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        Me.lblColon.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblColon.Width = 8
        Me.lblColon.Text = ":"
        '
        'lblStatBarName
        '
        Me.lblStatBarName.Font = New System.Drawing.Font("Tahoma", 9, System.Drawing.FontStyle.Bold)
        Me.lblStatBarName.ForeColor = System.Drawing.SystemColors.Highlight
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.btnCut)
        Me.ToolBar1.Buttons.Add(Me.btnCopy)
        Me.ToolBar1.Buttons.Add(Me.btnPaste)
        Me.ToolBar1.Buttons.Add(Me.btnUndo)
        '
        'InputPanel1
        '
        Me.InputPanel1.Enabled = True
        '
        'PatientInfo
        '
        Me.Controls.Add(Me.VScroll1)
        Me.Controls.Add(Me.StatBarFrame)
        Me.Controls.Add(Me.TabControl1)
        Me.Controls.Add(Me.ToolBar1)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PocketRx"
        Me.m_Tmr = New System.Windows.Forms.Timer
        Me.m_Tmr.Enabled = False
        Me.m_Tmr.Interval = 1000

    End Sub

End Class
