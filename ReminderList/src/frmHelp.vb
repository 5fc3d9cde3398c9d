' Shows help pages in an HTML viewer: ShowHelp chooses a title and page from the HelpItem value
' and displays the text that ReadHelpFile returns. The Back menu only hides the form, so it can be
' shown again.
Imports OpenNETCF.Windows.Forms

Public Class frmHelp

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

        'Add any initialization after the InitializeComponent() call

    End Sub

    Private Sub mnuBack_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuBack.Click
        Me.Hide()
    End Sub

    Public Enum HelpItem
        UserGuide = 0
        About = 1
    End Enum

    Public Sub ShowHelp(ByVal HelpItem As HelpItem)

        Dim Help As String

        Select Case HelpItem

            Case HelpItem.UserGuide
                Me.Text = "User Guide"
                Help = (New SPLibV.Functions).ReadHelpFile("UserGuide.htm", New String() {})

            Case HelpItem.About
                Me.Text = "About"
                ' Passes the pair "Version" and the running assembly's major.minor version, such
                ' as 2.1 from 2.1.0.0.
                Help = (New SPLibV.Functions).ReadHelpFile("About.htm", New String() {"Version", System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Major & "." & System.Reflection.Assembly.GetExecutingAssembly.GetName.Version.Minor})
        End Select
        HtmlViewer.Source = Help

    End Sub

End Class
