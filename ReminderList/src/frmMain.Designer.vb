Partial Class frmMain
    Inherits System.Windows.Forms.Form

    Protected Overloads Overrides Sub Dispose(ByVal disposing As Boolean)
        MyBase.Dispose(disposing)

    End Sub

    Friend WithEvents mnuExit As System.Windows.Forms.MenuItem
    Friend WithEvents mnuHelp As System.Windows.Forms.MenuItem
    Friend WithEvents mnuGetList As System.Windows.Forms.MenuItem
    Friend WithEvents mnuPutList As System.Windows.Forms.MenuItem
    Friend WithEvents pnlZoom As System.Windows.Forms.Panel
    Friend WithEvents mnuDisconnectPhone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuConnectPhone As System.Windows.Forms.MenuItem
    Friend WithEvents mnuAbout As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMostLikely As System.Windows.Forms.MenuItem
    Friend WithEvents mnuMenu As System.Windows.Forms.MenuItem
    Friend WithEvents lblZoom As System.Windows.Forms.Label
    Friend WithEvents MainMenu1 As System.Windows.Forms.MainMenu
    Friend WithEvents MenuItem8 As System.Windows.Forms.MenuItem
    Friend WithEvents MenuItem9 As System.Windows.Forms.MenuItem
    Friend WithEvents lstReminderList As System.Windows.Forms.ListView
    Friend WithEvents mnuUserGuide As System.Windows.Forms.MenuItem

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer. 
    'Do not modify it using the code editor.
    Private Sub InitializeComponent()
        Dim resources As System.Resources.ResourceManager = New System.Resources.ResourceManager(GetType(frmMain))
        Me.MainMenu1 = New System.Windows.Forms.MainMenu
        Me.mnuMostLikely = New System.Windows.Forms.MenuItem
        Me.mnuMenu = New System.Windows.Forms.MenuItem
        Me.mnuGetList = New System.Windows.Forms.MenuItem
        Me.mnuPutList = New System.Windows.Forms.MenuItem
        Me.MenuItem9 = New System.Windows.Forms.MenuItem
        Me.mnuConnectPhone = New System.Windows.Forms.MenuItem
        Me.mnuDisconnectPhone = New System.Windows.Forms.MenuItem
        Me.MenuItem8 = New System.Windows.Forms.MenuItem
        Me.mnuHelp = New System.Windows.Forms.MenuItem
        Me.mnuUserGuide = New System.Windows.Forms.MenuItem
        Me.mnuAbout = New System.Windows.Forms.MenuItem
        Me.mnuExit = New System.Windows.Forms.MenuItem
        Me.lstReminderList = New System.Windows.Forms.ListView
        Me.pnlZoom = New System.Windows.Forms.Panel
        Me.lblZoom = New System.Windows.Forms.Label
        '
        'MainMenu1
        '
        Me.MainMenu1.MenuItems.Add(Me.mnuMostLikely)
        Me.MainMenu1.MenuItems.Add(Me.mnuMenu)
        '
        'mnuMostLikely
        '
        Me.mnuMostLikely.Text = "Get List"
        '
        'mnuMenu
        '
        Me.mnuMenu.MenuItems.Add(Me.mnuGetList)
        Me.mnuMenu.MenuItems.Add(Me.mnuPutList)
        Me.mnuMenu.MenuItems.Add(Me.MenuItem9)
        Me.mnuMenu.MenuItems.Add(Me.mnuConnectPhone)
        Me.mnuMenu.MenuItems.Add(Me.mnuDisconnectPhone)
        Me.mnuMenu.MenuItems.Add(Me.MenuItem8)
        Me.mnuMenu.MenuItems.Add(Me.mnuHelp)
        Me.mnuMenu.MenuItems.Add(Me.mnuExit)
        Me.mnuMenu.Text = "Menu"
        '
        'mnuGetList
        '
        Me.mnuGetList.Text = "Get List"
        '
        'mnuPutList
        '
        Me.mnuPutList.Text = "Put List"
        '
        'MenuItem9
        '
        Me.MenuItem9.Text = "-"
        '
        'mnuConnectPhone
        '
        Me.mnuConnectPhone.Text = "Connect Phone"
        '
        'mnuDisconnectPhone
        '
        Me.mnuDisconnectPhone.Text = "Disconnect Phone"
        '
        'MenuItem8
        '
        Me.MenuItem8.Text = "-"
        '
        'mnuHelp
        '
        Me.mnuHelp.MenuItems.Add(Me.mnuUserGuide)
        Me.mnuHelp.MenuItems.Add(Me.mnuAbout)
        Me.mnuHelp.Text = "Help"
        '
        'mnuUserGuide
        '
        Me.mnuUserGuide.Text = "User Guide"
        '
        'mnuAbout
        '
        Me.mnuAbout.Text = "About"
        '
        'mnuExit
        '
        Me.mnuExit.Text = "Exit"
        '
        'lstReminderList
        '
        Me.lstReminderList.CheckBoxes = True
        Me.lstReminderList.FullRowSelect = True
        Me.lstReminderList.View = System.Windows.Forms.View.List
        '
        'pnlZoom
        '
        Me.pnlZoom.BackColor = System.Drawing.Color.LightSteelBlue
        Me.pnlZoom.Controls.Add(Me.lblZoom)
        Me.pnlZoom.Location = New System.Drawing.Point(64, 8)
        Me.pnlZoom.Size = New System.Drawing.Size(104, 164)
        Me.pnlZoom.Visible = False
        '
        'lblZoom
        '
        Me.lblZoom.Size = New System.Drawing.Size(104, 164)
        '
        'frmMain
        '
        Me.Controls.Add(Me.pnlZoom)
        Me.Controls.Add(Me.lstReminderList)
        Me.Font = New System.Drawing.Font("Nina", 9.75!, System.Drawing.FontStyle.Regular)
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.Menu = Me.MainMenu1
        Me.Text = "ReminderList"

    End Sub

End Class
