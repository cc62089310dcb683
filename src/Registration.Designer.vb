Partial Public Class Registration
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub

    Friend WithEvents ImageCtl2 As System.Windows.Forms.PictureBox
    Friend WithEvents ImageCtl1 As System.Windows.Forms.PictureBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents Label7 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents pnlPleaseRegister As System.Windows.Forms.Panel
    Friend WithEvents cmdContinue As System.Windows.Forms.Button
    Friend WithEvents nmProductKey As System.Windows.Forms.Label
    Friend WithEvents nmWebAddress As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents pnlRegistered As System.Windows.Forms.Panel
    Friend WithEvents lblVersion As System.Windows.Forms.Label
    Friend WithEvents lblProduct As System.Windows.Forms.Label
    Friend WithEvents nmVersion As System.Windows.Forms.Label
    Friend WithEvents nmProduct As System.Windows.Forms.Label
    Friend WithEvents Label9 As System.Windows.Forms.Label
    Friend WithEvents lblEmail As System.Windows.Forms.Label
    Friend WithEvents lblProductKey As System.Windows.Forms.Label
    Friend WithEvents Label12 As System.Windows.Forms.Label
    Friend WithEvents Label13 As System.Windows.Forms.Label
    Friend WithEvents Label15 As System.Windows.Forms.Label
    Friend WithEvents Label14 As System.Windows.Forms.Label
    Friend WithEvents Label16 As System.Windows.Forms.Label
    Friend WithEvents Label17 As System.Windows.Forms.Label
    Friend WithEvents key1 As System.Windows.Forms.TextBox
    Friend WithEvents key2 As System.Windows.Forms.TextBox
    Friend WithEvents key3 As System.Windows.Forms.TextBox
    Friend WithEvents key4 As System.Windows.Forms.TextBox
    Friend WithEvents Label20 As System.Windows.Forms.Label
    Friend WithEvents lblThankYou As System.Windows.Forms.Label
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents editEmail As System.Windows.Forms.TextBox
    Friend WithEvents Button1 As System.Windows.Forms.Button

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(Registration))
        Me.ImageCtl2 = New System.Windows.Forms.PictureBox
        Me.ImageCtl1 = New System.Windows.Forms.PictureBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.Label7 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.pnlPleaseRegister = New System.Windows.Forms.Panel
        Me.Label17 = New System.Windows.Forms.Label
        Me.Label16 = New System.Windows.Forms.Label
        Me.Label15 = New System.Windows.Forms.Label
        Me.key4 = New System.Windows.Forms.TextBox
        Me.key3 = New System.Windows.Forms.TextBox
        Me.key2 = New System.Windows.Forms.TextBox
        Me.key1 = New System.Windows.Forms.TextBox
        Me.Label14 = New System.Windows.Forms.Label
        Me.editEmail = New System.Windows.Forms.TextBox
        Me.Label2 = New System.Windows.Forms.Label
        Me.cmdContinue = New System.Windows.Forms.Button
        Me.nmProductKey = New System.Windows.Forms.Label
        Me.nmWebAddress = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.pnlRegistered = New System.Windows.Forms.Panel
        Me.Button1 = New System.Windows.Forms.Button
        Me.Label20 = New System.Windows.Forms.Label
        Me.lblThankYou = New System.Windows.Forms.Label
        Me.Label13 = New System.Windows.Forms.Label
        Me.lblProductKey = New System.Windows.Forms.Label
        Me.Label12 = New System.Windows.Forms.Label
        Me.lblEmail = New System.Windows.Forms.Label
        Me.Label9 = New System.Windows.Forms.Label
        Me.lblVersion = New System.Windows.Forms.Label
        Me.lblProduct = New System.Windows.Forms.Label
        Me.nmVersion = New System.Windows.Forms.Label
        Me.nmProduct = New System.Windows.Forms.Label
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'ImageCtl2
        '
        Me.ImageCtl2.Image = CType(resources.GetObject("ImageCtl2.Image"), System.Drawing.Image)
        Me.ImageCtl2.Location = New System.Drawing.Point(8, 40)
        Me.ImageCtl2.Size = New System.Drawing.Size(33, 33)
        '
        'ImageCtl1
        '
        Me.ImageCtl1.Image = CType(resources.GetObject("ImageCtl1.Image"), System.Drawing.Image)
        Me.ImageCtl1.Location = New System.Drawing.Point(0, 136)
        Me.ImageCtl1.Size = New System.Drawing.Size(240, 46)
        '
        'Label1
        '
        Me.Label1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label1.Location = New System.Drawing.Point(0, 96)
        Me.Label1.Size = New System.Drawing.Size(67, 17)
        Me.Label1.Text = "Questions?"
        '
        'Label7
        '
        Me.Label7.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label7.ForeColor = System.Drawing.Color.Red
        Me.Label7.Location = New System.Drawing.Point(72, 96)
        Me.Label7.Size = New System.Drawing.Size(28, 17)
        Me.Label7.Text = "Ask!"
        '
        'Label3
        '
        Me.Label3.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.Label3.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label3.Location = New System.Drawing.Point(40, 112)
        Me.Label3.Size = New System.Drawing.Size(144, 13)
        Me.Label3.Text = "http://www.vendor.example"
        '
        'Label4
        '
        Me.Label4.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.Label4.ForeColor = System.Drawing.SystemColors.Highlight
        Me.Label4.Location = New System.Drawing.Point(40, 128)
        Me.Label4.Size = New System.Drawing.Size(136, 13)
        Me.Label4.Text = "custservice@vendor.example"
        '
        'pnlPleaseRegister
        '
        Me.pnlPleaseRegister.Controls.Add(Me.Label17)
        Me.pnlPleaseRegister.Controls.Add(Me.Label16)
        Me.pnlPleaseRegister.Controls.Add(Me.Label15)
        Me.pnlPleaseRegister.Controls.Add(Me.key4)
        Me.pnlPleaseRegister.Controls.Add(Me.key3)
        Me.pnlPleaseRegister.Controls.Add(Me.key2)
        Me.pnlPleaseRegister.Controls.Add(Me.key1)
        Me.pnlPleaseRegister.Controls.Add(Me.Label14)
        Me.pnlPleaseRegister.Controls.Add(Me.editEmail)
        Me.pnlPleaseRegister.Controls.Add(Me.Label2)
        Me.pnlPleaseRegister.Controls.Add(Me.cmdContinue)
        Me.pnlPleaseRegister.Controls.Add(Me.nmProductKey)
        Me.pnlPleaseRegister.Controls.Add(Me.nmWebAddress)
        Me.pnlPleaseRegister.Controls.Add(Me.Label5)
        Me.pnlPleaseRegister.Location = New System.Drawing.Point(8, 8)
        Me.pnlPleaseRegister.Size = New System.Drawing.Size(240, 128)
        '
        'Label17
        '
        Me.Label17.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label17.Location = New System.Drawing.Point(184, 72)
        Me.Label17.Size = New System.Drawing.Size(8, 17)
        Me.Label17.Text = "-"
        '
        'Label16
        '
        Me.Label16.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label16.Location = New System.Drawing.Point(144, 72)
        Me.Label16.Size = New System.Drawing.Size(8, 17)
        Me.Label16.Text = "-"
        '
        'Label15
        '
        Me.Label15.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label15.Location = New System.Drawing.Point(104, 72)
        Me.Label15.Size = New System.Drawing.Size(8, 17)
        Me.Label15.Text = "-"
        '
        'key4
        '
        Me.key4.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.key4.Location = New System.Drawing.Point(192, 72)
        Me.key4.MaxLength = 4
        Me.key4.Size = New System.Drawing.Size(32, 20)
        Me.key4.Text = ""
        '
        'key3
        '
        Me.key3.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.key3.Location = New System.Drawing.Point(152, 72)
        Me.key3.MaxLength = 4
        Me.key3.Size = New System.Drawing.Size(32, 20)
        Me.key3.Text = ""
        '
        'key2
        '
        Me.key2.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.key2.Location = New System.Drawing.Point(112, 72)
        Me.key2.MaxLength = 4
        Me.key2.Size = New System.Drawing.Size(32, 20)
        Me.key2.Text = ""
        '
        'key1
        '
        Me.key1.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.key1.Location = New System.Drawing.Point(72, 72)
        Me.key1.MaxLength = 4
        Me.key1.Size = New System.Drawing.Size(32, 20)
        Me.key1.Text = ""
        '
        'Label14
        '
        Me.Label14.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label14.Size = New System.Drawing.Size(96, 17)
        Me.Label14.Text = "Registration"
        '
        'editEmail
        '
        Me.editEmail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.editEmail.Location = New System.Drawing.Point(72, 48)
        Me.editEmail.Size = New System.Drawing.Size(152, 20)
        Me.editEmail.Text = ""
        '
        'Label2
        '
        Me.Label2.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Label2.Location = New System.Drawing.Point(32, 48)
        Me.Label2.Size = New System.Drawing.Size(40, 17)
        Me.Label2.Text = "Email:"
        '
        'cmdContinue
        '
        Me.cmdContinue.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.cmdContinue.Location = New System.Drawing.Point(152, 96)
        Me.cmdContinue.Text = "Register"
        '
        'nmProductKey
        '
        Me.nmProductKey.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.nmProductKey.Location = New System.Drawing.Point(32, 72)
        Me.nmProductKey.Size = New System.Drawing.Size(32, 17)
        Me.nmProductKey.Text = "Key:"
        '
        'nmWebAddress
        '
        Me.nmWebAddress.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Underline)
        Me.nmWebAddress.ForeColor = System.Drawing.SystemColors.Highlight
        Me.nmWebAddress.Location = New System.Drawing.Point(33, 30)
        Me.nmWebAddress.Size = New System.Drawing.Size(200, 17)
        Me.nmWebAddress.Text = "http://www.vendor.example/pocketrx.asp"
        '
        'Label5
        '
        Me.Label5.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.Label5.Location = New System.Drawing.Point(0, 16)
        Me.Label5.Size = New System.Drawing.Size(232, 17)
        '
        'pnlRegistered
        '
        Me.pnlRegistered.Controls.Add(Me.Button1)
        Me.pnlRegistered.Controls.Add(Me.Label20)
        Me.pnlRegistered.Controls.Add(Me.Label4)
        Me.pnlRegistered.Controls.Add(Me.Label3)
        Me.pnlRegistered.Controls.Add(Me.lblThankYou)
        Me.pnlRegistered.Controls.Add(Me.Label13)
        Me.pnlRegistered.Controls.Add(Me.lblProductKey)
        Me.pnlRegistered.Controls.Add(Me.Label12)
        Me.pnlRegistered.Controls.Add(Me.lblEmail)
        Me.pnlRegistered.Controls.Add(Me.Label9)
        Me.pnlRegistered.Controls.Add(Me.lblVersion)
        Me.pnlRegistered.Controls.Add(Me.lblProduct)
        Me.pnlRegistered.Controls.Add(Me.nmVersion)
        Me.pnlRegistered.Controls.Add(Me.nmProduct)
        Me.pnlRegistered.Controls.Add(Me.Label1)
        Me.pnlRegistered.Controls.Add(Me.Label7)
        Me.pnlRegistered.Location = New System.Drawing.Point(8, 8)
        Me.pnlRegistered.Size = New System.Drawing.Size(232, 184)
        '
        'Button1
        '
        Me.Button1.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Bold)
        Me.Button1.Location = New System.Drawing.Point(152, 160)
        Me.Button1.Text = "Continue"
        '
        'Label20
        '
        Me.Label20.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label20.ForeColor = System.Drawing.SystemColors.ControlText
        Me.Label20.Location = New System.Drawing.Point(220, 112)
        Me.Label20.Size = New System.Drawing.Size(17, 16)
        Me.Label20.Text = "."
        Me.Label20.Visible = False
        '
        'lblThankYou
        '
        Me.lblThankYou.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblThankYou.ForeColor = System.Drawing.Color.Red
        Me.lblThankYou.Location = New System.Drawing.Point(40, 152)
        Me.lblThankYou.Size = New System.Drawing.Size(136, 32)
        Me.lblThankYou.Text = "Thank you for for purchasing PocketRx!"
        Me.lblThankYou.Visible = False
        '
        'Label13
        '
        Me.Label13.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Bold)
        Me.Label13.Size = New System.Drawing.Size(80, 16)
        Me.Label13.Text = "Registration"
        '
        'lblProductKey
        '
        Me.lblProductKey.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblProductKey.Location = New System.Drawing.Point(96, 73)
        Me.lblProductKey.Size = New System.Drawing.Size(136, 17)
        Me.lblProductKey.Text = "lblProductKey"
        '
        'Label12
        '
        Me.Label12.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label12.Location = New System.Drawing.Point(40, 73)
        Me.Label12.Size = New System.Drawing.Size(40, 17)
        Me.Label12.Text = "Key:"
        '
        'lblEmail
        '
        Me.lblEmail.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.lblEmail.Location = New System.Drawing.Point(96, 57)
        Me.lblEmail.Size = New System.Drawing.Size(136, 17)
        Me.lblEmail.Text = "lblEmail"
        '
        'Label9
        '
        Me.Label9.Font = New System.Drawing.Font("Tahoma", 8.0!, System.Drawing.FontStyle.Regular)
        Me.Label9.Location = New System.Drawing.Point(40, 57)
        Me.Label9.Size = New System.Drawing.Size(49, 17)
        Me.Label9.Text = "Email:"
        '
        'lblVersion
        '
        Me.lblVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblVersion.Location = New System.Drawing.Point(96, 41)
        Me.lblVersion.Size = New System.Drawing.Size(50, 17)
        Me.lblVersion.Text = "1.0"
        '
        'lblProduct
        '
        Me.lblProduct.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.lblProduct.Location = New System.Drawing.Point(96, 25)
        Me.lblProduct.Size = New System.Drawing.Size(136, 17)
        Me.lblProduct.Text = "PocketRx Standard Ed."
        '
        'nmVersion
        '
        Me.nmVersion.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.nmVersion.Location = New System.Drawing.Point(40, 41)
        Me.nmVersion.Size = New System.Drawing.Size(49, 17)
        Me.nmVersion.Text = "Version:"
        '
        'nmProduct
        '
        Me.nmProduct.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.nmProduct.Location = New System.Drawing.Point(40, 25)
        Me.nmProduct.Size = New System.Drawing.Size(49, 17)
        Me.nmProduct.Text = "Product:"
        '
        'Registration
        '
        Me.ClientSize = New System.Drawing.Size(240, 293)
        Me.Controls.Add(Me.ImageCtl2)
        Me.Controls.Add(Me.ImageCtl1)
        Me.Controls.Add(Me.pnlPleaseRegister)
        Me.Controls.Add(Me.pnlRegistered)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "PocketRx"

    End Sub

End Class
