Partial Class appAddDelList
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)
    End Sub
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents InputPanel1 As Microsoft.WindowsCE.Forms.InputPanel
    Friend WithEvents editBox As System.Windows.Forms.TextBox
    Friend WithEvents Frame1 As System.Windows.Forms.Panel
    Friend WithEvents cmdAdd As System.Windows.Forms.Button
    Friend WithEvents cmdDelete As System.Windows.Forms.Button
    Friend WithEvents TreeViewCtl1 As System.Windows.Forms.TreeView

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> Private Sub InitializeComponent()
        Me.editBox = New System.Windows.Forms.TextBox
        Me.Frame1 = New System.Windows.Forms.Panel
        Me.TreeViewCtl1 = New System.Windows.Forms.TreeView
        Me.cmdDelete = New System.Windows.Forms.Button
        Me.cmdAdd = New System.Windows.Forms.Button
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.InputPanel1 = New Microsoft.WindowsCE.Forms.InputPanel
        '
        'editBox
        '
        Me.editBox.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.editBox.Size = New System.Drawing.Size(104, 21)
        Me.editBox.Text = ""
        '
        'Frame1
        '
        Me.Frame1.Controls.Add(Me.TreeViewCtl1)
        Me.Frame1.Controls.Add(Me.cmdDelete)
        Me.Frame1.Controls.Add(Me.cmdAdd)
        Me.Frame1.Controls.Add(Me.editBox)
        Me.Frame1.Location = New System.Drawing.Point(8, 8)
        Me.Frame1.Size = New System.Drawing.Size(224, 256)
        '
        'TreeViewCtl1
        '
        Me.TreeViewCtl1.ImageIndex = -1
        Me.TreeViewCtl1.Location = New System.Drawing.Point(0, 32)
        Me.TreeViewCtl1.SelectedImageIndex = -1
        Me.TreeViewCtl1.ShowLines = False
        Me.TreeViewCtl1.ShowPlusMinus = False
        Me.TreeViewCtl1.ShowRootLines = False
        Me.TreeViewCtl1.Size = New System.Drawing.Size(216, 216)
        '
        'cmdDelete
        '
        Me.cmdDelete.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.cmdDelete.Location = New System.Drawing.Point(168, 0)
        Me.cmdDelete.Size = New System.Drawing.Size(48, 24)
        Me.cmdDelete.Text = "Delete"
        '
        'cmdAdd
        '
        Me.cmdAdd.Font = New System.Drawing.Font("Tahoma", 8.25!, System.Drawing.FontStyle.Regular)
        Me.cmdAdd.Location = New System.Drawing.Point(112, 0)
        Me.cmdAdd.Size = New System.Drawing.Size(48, 24)
        Me.cmdAdd.Text = "Add"
        '
        'InputPanel1
        '
        Me.InputPanel1.Enabled = True
        '
        'appAddDelList
        '
        Me.Controls.Add(Me.Frame1)
        Me.Menu = Me.MainMenu1
        Me.MinimizeBox = False
        Me.Text = "Add Del List"

    End Sub

End Class
