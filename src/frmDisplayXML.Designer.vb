Partial Class frmDisplayXML
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
        'Insert user code in this procedure to finalize the class.
        frmRegistration.Dispose()
        frmRegistration = Nothing
        frmPrescriptionInfo.Dispose()
        frmPrescriptionInfo = Nothing

    End Sub

    'Required by the Windows Form Designer
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents mnuNewDrop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPatient As System.Windows.Forms.MenuItem
    Friend WithEvents mnuInsurance As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDoctor As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPharmacy As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPrescription As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEditDrop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuDuplicate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuToolsDrop As System.Windows.Forms.MenuItem
    Friend WithEvents mnuOptions As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPolicyTypes As System.Windows.Forms.MenuItem
    Friend WithEvents mnuUnitNames As System.Windows.Forms.MenuItem
    Friend WithEvents mnuRegistration As System.Windows.Forms.MenuItem
    Public WithEvents iconList As System.Windows.Forms.ImageList
    Public WithEvents commandButtonList As System.Windows.Forms.ImageList
    Friend WithEvents TreeViewCtl1 As PocketRx.NTreeView
    Friend WithEvents ContextMenu1 As System.Windows.Forms.ContextMenu
    Friend WithEvents mnuContextEdit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContextDelete As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContextDuplicate As System.Windows.Forms.MenuItem
    Friend WithEvents mnuContextNew As System.Windows.Forms.MenuItem
    Friend WithEvents lblTrialInfo As System.Windows.Forms.Label
    Friend WithEvents ImageCtl1 As System.Windows.Forms.PictureBox

    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmDisplayXML))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuNewDrop = New System.Windows.Forms.MenuItem
        Me.mnuPatient = New System.Windows.Forms.MenuItem
        Me.mnuInsurance = New System.Windows.Forms.MenuItem
        Me.mnuDoctor = New System.Windows.Forms.MenuItem
        Me.mnuPharmacy = New System.Windows.Forms.MenuItem
        Me.mnuPrescription = New System.Windows.Forms.MenuItem
        Me.mnuEditDrop = New System.Windows.Forms.MenuItem
        Me.mnuEdit = New System.Windows.Forms.MenuItem
        Me.mnuDelete = New System.Windows.Forms.MenuItem
        Me.mnuDuplicate = New System.Windows.Forms.MenuItem
        Me.mnuToolsDrop = New System.Windows.Forms.MenuItem
        Me.mnuOptions = New System.Windows.Forms.MenuItem
        Me.mnuPolicyTypes = New System.Windows.Forms.MenuItem
        Me.mnuUnitNames = New System.Windows.Forms.MenuItem
        Me.mnuRegistration = New System.Windows.Forms.MenuItem
        Me.iconList = New System.Windows.Forms.ImageList
        Me.commandButtonList = New System.Windows.Forms.ImageList
        Me.TreeViewCtl1 = New PocketRx.NTreeView
        Me.ContextMenu1 = New System.Windows.Forms.ContextMenu
        Me.mnuContextEdit = New System.Windows.Forms.MenuItem
        Me.mnuContextDelete = New System.Windows.Forms.MenuItem
        Me.mnuContextDuplicate = New System.Windows.Forms.MenuItem
        Me.mnuContextNew = New System.Windows.Forms.MenuItem
        Me.lblTrialInfo = New System.Windows.Forms.Label
        Me.ImageCtl1 = New System.Windows.Forms.PictureBox
        Me.MainMenu1.MenuItems.Add(Me.mnuNewDrop)
        Me.MainMenu1.MenuItems.Add(Me.mnuEditDrop)
        Me.MainMenu1.MenuItems.Add(Me.mnuToolsDrop)
        Me.mnuNewDrop.MenuItems.Add(Me.mnuPatient)
        Me.mnuNewDrop.MenuItems.Add(Me.mnuInsurance)
        Me.mnuNewDrop.MenuItems.Add(Me.mnuDoctor)
        Me.mnuNewDrop.MenuItems.Add(Me.mnuPharmacy)
        Me.mnuNewDrop.MenuItems.Add(Me.mnuPrescription)
        Me.mnuNewDrop.Text = "New"
        Me.mnuPatient.Text = "Patient"
        Me.mnuInsurance.Text = "Insurance"
        Me.mnuDoctor.Text = "Physician"
        Me.mnuPharmacy.Text = "Pharmacy"
        Me.mnuPrescription.Text = "Prescription"
        Me.mnuEditDrop.MenuItems.Add(Me.mnuEdit)
        Me.mnuEditDrop.MenuItems.Add(Me.mnuDelete)
        Me.mnuEditDrop.MenuItems.Add(Me.mnuDuplicate)
        Me.mnuEditDrop.Text = "Edit"
        Me.mnuEdit.Text = "Edit"
        Me.mnuDelete.Text = "Delete"
        Me.mnuDuplicate.Text = "Duplicate"
        Me.mnuToolsDrop.MenuItems.Add(Me.mnuOptions)
        Me.mnuToolsDrop.MenuItems.Add(Me.mnuPolicyTypes)
        Me.mnuToolsDrop.MenuItems.Add(Me.mnuUnitNames)
        Me.mnuToolsDrop.MenuItems.Add(Me.mnuRegistration)
        Me.mnuToolsDrop.Text = "Tools"
        Me.mnuOptions.Text = "Options..."
        Me.mnuPolicyTypes.Text = "Policy Types..."
        Me.mnuUnitNames.Text = "Unit Names..."
        Me.mnuRegistration.Text = "Registration..."
        Me.iconList.Images.Add(CType(resources.GetObject("resource"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource1"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource2"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource3"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource4"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource5"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource6"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource7"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource8"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource9"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource10"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource11"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource12"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource13"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource14"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource15"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource16"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource17"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource18"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource19"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource20"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource21"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource22"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource23"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource24"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource25"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource26"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource27"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource28"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource29"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource30"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource31"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource32"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource33"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource34"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource35"), System.Drawing.Image))
        Me.iconList.Images.Add(CType(resources.GetObject("resource36"), System.Drawing.Image))
        Me.iconList.ImageSize = New System.Drawing.Size(16, 16)
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource37"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource38"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource39"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource40"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource41"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource42"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource43"), System.Drawing.Image))
        Me.commandButtonList.Images.Add(CType(resources.GetObject("resource44"), System.Drawing.Image))
        Me.commandButtonList.ImageSize = New System.Drawing.Size(16, 16)
        Me.TreeViewCtl1.ContextMenu = Me.ContextMenu1
        Me.TreeViewCtl1.ImageList = Me.iconList
        Me.TreeViewCtl1.Location = New System.Drawing.Point(8, 8)
        Me.TreeViewCtl1.Size = New System.Drawing.Size(208, 144)
        Me.ContextMenu1.MenuItems.Add(Me.mnuContextEdit)
        Me.ContextMenu1.MenuItems.Add(Me.mnuContextDelete)
        Me.ContextMenu1.MenuItems.Add(Me.mnuContextDuplicate)
        Me.ContextMenu1.MenuItems.Add(Me.mnuContextNew)
        Me.mnuContextEdit.Text = "Edit"
        Me.mnuContextDelete.Text = "Delete"
        Me.mnuContextDuplicate.Text = "Duplicate"
        Me.mnuContextNew.Text = "New"
        Me.lblTrialInfo.Location = New System.Drawing.Point(8, 229)
        Me.lblTrialInfo.Size = New System.Drawing.Size(208, 16)
        Me.lblTrialInfo.Text = "Trial Version: 12 days remaining!"
        Me.ImageCtl1.Image = CType(resources.GetObject("ImageCtl1.Image"), System.Drawing.Image)
        Me.ImageCtl1.Location = New System.Drawing.Point(0, 176)
        Me.ImageCtl1.Size = New System.Drawing.Size(240, 46)
        Me.Controls.Add(Me.ImageCtl1)
        Me.Controls.Add(Me.lblTrialInfo)
        Me.Controls.Add(Me.TreeViewCtl1)
        Me.Menu = Me.MainMenu1
        Me.Text = "PocketRx"

    End Sub

End Class
