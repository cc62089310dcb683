Partial Class InsuranceInfo

    REM Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents m_Tmr As System.Windows.Forms.Timer
    Friend WithEvents btnCut As System.Windows.Forms.ToolBarButton
    Friend WithEvents ToolBar1 As System.Windows.Forms.ToolBar
    Friend WithEvents btnCopy As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnPaste As System.Windows.Forms.ToolBarButton
    Friend WithEvents btnUndo As System.Windows.Forms.ToolBarButton
    Friend WithEvents VScroll1 As System.Windows.Forms.VScrollBar
    Friend WithEvents StatBarFrame As System.Windows.Forms.Panel
    Friend WithEvents lblColon As System.Windows.Forms.Label
    Friend WithEvents pbStatusBar As System.Windows.Forms.PictureBox
    Friend WithEvents pbPocketRx As System.Windows.Forms.PictureBox
    Friend WithEvents lblStatBarName As System.Windows.Forms.Label
    Friend WithEvents TabControl1 As System.Windows.Forms.TabControl
    Friend WithEvents tpProperties As System.Windows.Forms.TabPage
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents Label6 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lblName As System.Windows.Forms.Label
    Friend WithEvents tpServCoPay As System.Windows.Forms.TabPage
    Friend WithEvents tpRxCoPay As System.Windows.Forms.TabPage
    Friend WithEvents tpNotes As System.Windows.Forms.TabPage
    Friend WithEvents Frame4 As System.Windows.Forms.Panel
    Friend WithEvents Notes As System.Windows.Forms.TextBox
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents lblDescription As System.Windows.Forms.Label
    Friend WithEvents editBox1 As System.Windows.Forms.TextBox
    Friend WithEvents lblPolicyNo As System.Windows.Forms.Label
    Friend WithEvents lblPatient As System.Windows.Forms.Label
    Friend WithEvents lblPolicyType As System.Windows.Forms.Label
    Friend WithEvents lblCompany As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents lblGroupNo As System.Windows.Forms.Label
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents lblEffectiveDate As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblStatus As System.Windows.Forms.Label
    Friend WithEvents Frame2 As System.Windows.Forms.Panel
    Friend WithEvents Frame3 As System.Windows.Forms.Panel
    Friend WithEvents editBox2 As System.Windows.Forms.TextBox
    Friend WithEvents editBox3 As System.Windows.Forms.TextBox
    Friend WithEvents oCmbInput1 As System.Windows.Forms.ComboBox
    Friend WithEvents lblOfficeCoPay As System.Windows.Forms.Label
    Friend WithEvents lblEmgRoom As System.Windows.Forms.Label
    Friend WithEvents lblUrgentCare As System.Windows.Forms.Label
    Friend WithEvents lblMentalHealth As System.Windows.Forms.Label
    Friend WithEvents lblInpatient As System.Windows.Forms.Label
    Friend WithEvents lblOutpatient As System.Windows.Forms.Label
    Friend WithEvents lblPreventative As System.Windows.Forms.Label
    Friend WithEvents Label10 As System.Windows.Forms.Label
    Friend WithEvents Label11 As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents lblGenericFormulary As System.Windows.Forms.Label
    Friend WithEvents lblGenericNonFormulary As System.Windows.Forms.Label
    Friend WithEvents lblBrandNameFormulary As System.Windows.Forms.Label
    Friend WithEvents lblBrandNameNonFormulary As System.Windows.Forms.Label
    Friend WithEvents lblOverTheCounter As System.Windows.Forms.Label
    Friend WithEvents lblOther As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents Label18 As System.Windows.Forms.Label
    Friend WithEvents Label19 As System.Windows.Forms.Label
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents Label21 As System.Windows.Forms.Label
    Friend WithEvents Label22 As System.Windows.Forms.Label
    Friend WithEvents Label23 As System.Windows.Forms.Label
    Friend WithEvents Label24 As System.Windows.Forms.Label
    Friend WithEvents Label25 As System.Windows.Forms.Label
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel

    REM NOTE: The following procedure is required by the Windows Form Designer
    REM It can be modified using the Windows Form Designer.
    REM Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.btnCut = New System.Windows.Forms.ToolBarButton
        Me.ToolBar1 = New System.Windows.Forms.ToolBar
        Me.btnCopy = New System.Windows.Forms.ToolBarButton
        Me.btnPaste = New System.Windows.Forms.ToolBarButton
        Me.btnUndo = New System.Windows.Forms.ToolBarButton
        Me.VScroll1 = New System.Windows.Forms.VScrollBar
        Me.StatBarFrame = New System.Windows.Forms.Panel
        Me.lblColon = New System.Windows.Forms.Label
        Me.pbStatusBar = New System.Windows.Forms.PictureBox
        Me.pbPocketRx = New System.Windows.Forms.PictureBox
        Me.lblStatBarName = New System.Windows.Forms.Label
        Me.TabControl1 = New System.Windows.Forms.TabControl
        Me.tpProperties = New System.Windows.Forms.TabPage
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblStatus = New System.Windows.Forms.Label
        Me.oCmbInput1 = New System.Windows.Forms.ComboBox
        Me.Label8 = New System.Windows.Forms.Label
        Me.lblEffectiveDate = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.lblGroupNo = New System.Windows.Forms.Label
        Me.Label6 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.editBox1 = New System.Windows.Forms.TextBox
        Me.lblPolicyNo = New System.Windows.Forms.Label
        Me.lblPatient = New System.Windows.Forms.Label
        Me.lblPolicyType = New System.Windows.Forms.Label
        Me.lblCompany = New System.Windows.Forms.Label
        Me.lblDescription = New System.Windows.Forms.Label
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label1 = New System.Windows.Forms.Label
        Me.lblName = New System.Windows.Forms.Label
        Me.tpServCoPay = New System.Windows.Forms.TabPage
        Me.Frame2 = New System.Windows.Forms.Panel
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.Label14 = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.Label11 = New System.Windows.Forms.Label
        Me.Label10 = New System.Windows.Forms.Label
        Me.lblPreventative = New System.Windows.Forms.Label
        Me.lblOutpatient = New System.Windows.Forms.Label
        Me.lblInpatient = New System.Windows.Forms.Label
        Me.lblMentalHealth = New System.Windows.Forms.Label
        Me.lblUrgentCare = New System.Windows.Forms.Label
        Me.lblEmgRoom = New System.Windows.Forms.Label
        Me.lblOfficeCoPay = New System.Windows.Forms.Label
        Me.editBox2 = New System.Windows.Forms.TextBox
        Me.tpRxCoPay = New System.Windows.Forms.TabPage
        Me.Frame3 = New System.Windows.Forms.Panel
        Me.Label25 = New System.Windows.Forms.Label
        Me.Label24 = New System.Windows.Forms.Label
        Me.Label23 = New System.Windows.Forms.Label
        Me.Label22 = New System.Windows.Forms.Label
        Me.Label21 = New System.Windows.Forms.Label
        Me.Label20 = New System.Windows.Forms.Label
        Me.Label19 = New System.Windows.Forms.Label
        Me.Label18 = New System.Windows.Forms.Label
        Me.Label17 = New System.Windows.Forms.Label
        Me.lblOther = New System.Windows.Forms.Label
        Me.lblOverTheCounter = New System.Windows.Forms.Label
        Me.lblBrandNameNonFormulary = New System.Windows.Forms.Label
        Me.lblBrandNameFormulary = New System.Windows.Forms.Label
        Me.lblGenericNonFormulary = New System.Windows.Forms.Label
        Me.lblGenericFormulary = New System.Windows.Forms.Label
        Me.editBox3 = New System.Windows.Forms.TextBox
        Me.tpNotes = New System.Windows.Forms.TabPage
        Me.Frame4 = New System.Windows.Forms.Panel
        Me.Notes = New System.Windows.Forms.TextBox
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'ToolBar1
        '
        Me.ToolBar1.Buttons.Add(Me.btnCut)
        Me.ToolBar1.Buttons.Add(Me.btnCopy)
        Me.ToolBar1.Buttons.Add(Me.btnPaste)
        Me.ToolBar1.Buttons.Add(Me.btnUndo)
        '
        'InsuranceInfo
        '
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PocketRx"
        Me.VScroll1.Parent = Me
        Me.StatBarFrame.Parent = Me
        Me.TabControl1.Parent = Me
        Me.ToolBar1.Parent = Me
        '
        'StatBarFrame
        '
        Me.StatBarFrame.Visible = False
        Me.lblColon.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblColon.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblColon.Width = 8
        Me.lblColon.Text = ":"
        Me.lblStatBarName.Font = New System.Drawing.Font("Tahoma", 9.0!, System.Drawing.FontStyle.Bold)
        Me.lblStatBarName.ForeColor = System.Drawing.SystemColors.Highlight
        Me.lblColon.Parent = Me.StatBarFrame
        Me.pbStatusBar.Parent = Me.StatBarFrame
        Me.pbPocketRx.Parent = Me.StatBarFrame
        Me.lblStatBarName.Parent = Me.StatBarFrame
        '
        'tpProperties
        '
        Me.tpProperties.Text = "Properties"
        Me.Label9.Font = m_fntReg
        Me.Label9.Text = "Status:"
        Me.Label9.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblStatus.Font = m_fntReg
        Me.lblStatus.Text = "Expired"
        Me.oCmbInput1.Visible = False
        Me.oCmbInput1.Font = m_fntReg
        Me.oCmbInput1.Location = New System.Drawing.Point(-100, -100)
        Me.Label8.Font = m_fntReg
        Me.Label8.Text = "Effective Date:"
        Me.Label8.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblEffectiveDate.Font = m_fntReg
        Me.Label7.Font = m_fntReg
        Me.Label7.Text = "Group No:"
        Me.Label7.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblGroupNo.Font = m_fntReg
        Me.Label6.Font = m_fntReg
        Me.Label6.Text = "Policy No:"
        Me.Label6.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label5.Font = m_fntReg
        Me.Label5.Text = "Patient:"
        Me.Label5.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label4.Font = m_fntReg
        Me.Label4.Text = "Policy Type:"
        Me.Label4.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label3.Font = m_fntReg
        Me.Label3.Text = "Company:"
        Me.Label3.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.editBox1.Visible = False
        Me.editBox1.Font = m_fntReg
        Me.editBox1.Location = New System.Drawing.Point(-100, -100)
        Me.lblPolicyNo.Font = m_fntReg
        Me.lblPatient.Font = m_fntReg
        Me.lblPolicyType.Font = m_fntReg
        Me.lblCompany.Font = m_fntReg
        Me.lblDescription.Font = m_fntReg
        Me.Label2.Font = m_fntReg
        Me.Label2.Text = "Description:"
        Me.Label2.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label1.Font = m_fntBld
        Me.Label1.Text = "Policy Name:"
        Me.Label1.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblName.Font = m_fntReg
        '
        'tpServCoPay
        '
        Me.tpServCoPay.Text = "Serv CoPay"
        Me.Label16.Font = m_fntReg
        Me.Label16.Text = "Preventative:"
        Me.Label16.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label15.Font = m_fntReg
        Me.Label15.Text = "Outpatient:"
        Me.Label15.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label14.Font = m_fntReg
        Me.Label14.Text = "Inpatient:"
        Me.Label14.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label13.Font = m_fntReg
        Me.Label13.Text = "Mental Health:"
        Me.Label13.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label12.Font = m_fntReg
        Me.Label12.Text = "Urgent Care:"
        Me.Label12.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label11.Font = m_fntReg
        Me.Label11.Text = "Emg. Room:"
        Me.Label11.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label10.Font = m_fntBld
        Me.Label10.Text = "Office CoPay:"
        Me.Label10.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.lblPreventative.Font = m_fntReg
        Me.lblOutpatient.Font = m_fntReg
        Me.lblInpatient.Font = m_fntReg
        Me.lblMentalHealth.Font = m_fntReg
        Me.lblUrgentCare.Font = m_fntReg
        Me.lblEmgRoom.Font = m_fntReg
        Me.lblOfficeCoPay.Font = m_fntReg
        Me.editBox2.Visible = False
        Me.editBox2.Font = m_fntReg
        Me.editBox2.Location = New System.Drawing.Point(-100, -100)
        '
        'tpRxCoPay
        '
        Me.tpRxCoPay.Text = "Rx CoPay"
        Me.Label25.Font = m_fntReg
        Me.Label25.Text = "Other:"
        Me.Label25.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label24.Font = m_fntReg
        Me.Label24.Text = "Over Counter:"
        Me.Label24.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label23.Font = m_fntBld
        Me.Label23.Text = "Other"
        Me.Label22.Font = m_fntReg
        Me.Label22.Text = "Non-Formul:"
        Me.Label22.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label21.Font = m_fntReg
        Me.Label21.Text = "Formulary:"
        Me.Label21.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label20.Font = m_fntBld
        Me.Label20.Text = "Brand Name"
        Me.Label19.Font = m_fntReg
        Me.Label19.Text = "Non-Formul:"
        Me.Label19.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label18.Font = m_fntReg
        Me.Label18.Text = "Formulary:"
        Me.Label18.TextAlign = System.Drawing.ContentAlignment.TopRight
        Me.Label17.Font = m_fntBld
        Me.Label17.Text = "Generic"
        Me.lblOther.Font = m_fntReg
        Me.lblOverTheCounter.Font = m_fntReg
        Me.lblBrandNameNonFormulary.Font = m_fntReg
        Me.lblBrandNameFormulary.Font = m_fntReg
        Me.lblGenericNonFormulary.Font = m_fntReg
        Me.lblGenericFormulary.Font = m_fntReg
        Me.editBox3.Visible = False
        Me.editBox3.Font = m_fntReg
        Me.editBox3.Location = New System.Drawing.Point(-100, -100)
        '
        'tpNotes
        '
        Me.tpNotes.Text = "Notes"
        Me.Notes.Font = m_fntReg
        Me.Notes.Multiline = True
        Me.Notes.ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        '
        'InputPanel1
        '
        Me.InputPanel1.Enabled = True
        '
        'TabControl1
        '
        Me.tpProperties.Parent = Me.TabControl1
        Me.tpServCoPay.Parent = Me.TabControl1
        Me.tpRxCoPay.Parent = Me.TabControl1
        Me.tpNotes.Parent = Me.TabControl1
        Me.Frame1.Parent = Me.tpProperties
        Me.Frame2.Parent = Me.tpServCoPay
        Me.Frame3.Parent = Me.tpRxCoPay
        Me.Frame4.Parent = Me.tpNotes
        '
        'Frame1
        '
        Me.Frame1.Visible = False
        Me.Label9.Parent = Me.Frame1
        Me.lblStatus.Parent = Me.Frame1
        Me.oCmbInput1.Parent = Me.Frame1
        Me.Label8.Parent = Me.Frame1
        Me.lblEffectiveDate.Parent = Me.Frame1
        Me.Label7.Parent = Me.Frame1
        Me.lblGroupNo.Parent = Me.Frame1
        Me.Label6.Parent = Me.Frame1
        Me.Label5.Parent = Me.Frame1
        Me.Label4.Parent = Me.Frame1
        Me.Label3.Parent = Me.Frame1
        Me.editBox1.Parent = Me.Frame1
        Me.lblPolicyNo.Parent = Me.Frame1
        Me.lblPatient.Parent = Me.Frame1
        Me.lblPolicyType.Parent = Me.Frame1
        Me.lblCompany.Parent = Me.Frame1
        Me.lblDescription.Parent = Me.Frame1
        Me.Label2.Parent = Me.Frame1
        Me.Label1.Parent = Me.Frame1
        Me.lblName.Parent = Me.Frame1
        '
        'Frame2
        '
        Me.Frame2.Visible = False
        Me.Label16.Parent = Me.Frame2
        Me.Label15.Parent = Me.Frame2
        Me.Label14.Parent = Me.Frame2
        Me.Label13.Parent = Me.Frame2
        Me.Label12.Parent = Me.Frame2
        Me.Label11.Parent = Me.Frame2
        Me.Label10.Parent = Me.Frame2
        Me.lblPreventative.Parent = Me.Frame2
        Me.lblOutpatient.Parent = Me.Frame2
        Me.lblInpatient.Parent = Me.Frame2
        Me.lblMentalHealth.Parent = Me.Frame2
        Me.lblUrgentCare.Parent = Me.Frame2
        Me.lblEmgRoom.Parent = Me.Frame2
        Me.lblOfficeCoPay.Parent = Me.Frame2
        Me.editBox2.Parent = Me.Frame2
        '
        'Frame3
        '
        Me.Frame3.Visible = False
        Me.Label25.Parent = Me.Frame3
        Me.Label24.Parent = Me.Frame3
        Me.Label23.Parent = Me.Frame3
        Me.Label22.Parent = Me.Frame3
        Me.Label21.Parent = Me.Frame3
        Me.Label20.Parent = Me.Frame3
        Me.Label19.Parent = Me.Frame3
        Me.Label18.Parent = Me.Frame3
        Me.Label17.Parent = Me.Frame3
        Me.lblOther.Parent = Me.Frame3
        Me.lblOverTheCounter.Parent = Me.Frame3
        Me.lblBrandNameNonFormulary.Parent = Me.Frame3
        Me.lblBrandNameFormulary.Parent = Me.Frame3
        Me.lblGenericNonFormulary.Parent = Me.Frame3
        Me.lblGenericFormulary.Parent = Me.Frame3
        Me.editBox3.Parent = Me.Frame3
        '
        'Frame4
        '
        Me.Frame4.Visible = False
        Me.Notes.Parent = Me.Frame4
        '
        'm_Tmr
        '
        Me.m_Tmr = New System.Windows.Forms.Timer
        Me.m_Tmr.Enabled = False
        Me.m_Tmr.Interval = 1000
    End Sub

End Class
