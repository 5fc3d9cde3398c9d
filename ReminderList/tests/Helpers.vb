Imports System.Net
Imports System.Reflection

''' <summary>
''' Runs the stand-in ReminderList service once, on the tests' own accounts, and points the SOAP
''' client at it (or at a port where nothing answers) through the default proxy.
''' </summary>
Friend Module StandIn
    ''' <summary>
    ''' These match the UserID attributes in Data, and tests compare registry text and Guids against
    ''' them.
    ''' </summary>
    Public Const UserA As String = "aaaaaaaa-0000-4000-8000-000000000001"
    Public Const UserB As String = "bbbbbbbb-0000-4000-8000-000000000002"
    Public Const UserD As String = "dddddddd-0000-4000-8000-000000000004"
    ''' <summary>
    ''' Each Account carries the UserID that the service returns for its TempID, plus the Items it
    ''' lists. Only UserD's item sets ReminderListID and the date attributes.
    ''' </summary>
    Private Const Data As String =
        "<Accounts>" &
        "<Account UserID='" & UserA & "' TempID='11111'><Item ReminderListItemID='a0000000-0000-4000-8000-000000000001' Quantity='2.5' Name='Milk'/>" &
        "<Item ReminderListItemID='a0000000-0000-4000-8000-000000000002' Quantity='1' Name='Whole grain rye bread, sliced'/></Account>" &
        "<Account UserID='" & UserB & "' TempID='22222'><Item ReminderListItemID='b0000000-0000-4000-8000-000000000001' Quantity='1' Name='Apples'/>" &
        "<Item ReminderListItemID='b0000000-0000-4000-8000-000000000002' Quantity='2' Name='Pears'/>" &
        "<Item ReminderListItemID='b0000000-0000-4000-8000-000000000003' Quantity='3' Name='Plums'/></Account>" &
        "<Account UserID='cccccccc-0000-4000-8000-000000000003' TempID='33333'><Item ReminderListItemID='c0000000-0000-4000-8000-000000000001' Quantity='4' Name='Candles'/></Account>" &
        "<Account UserID='" & UserD & "' TempID='44444'><Item ReminderListItemID='d0000000-0000-4000-8000-000000000001' " &
        "ReminderListID='d1000000-0000-4000-8000-000000000001' Quantity='1.5' Name='Flour' DateCreated='2026-12-01T09:00:00' DateUpdated='2026-12-02T10:30:00'/></Account>" &
        "</Accounts>"
    ''' <summary>
    ''' This is initialised on the module's first use, so the server starts once, before any test
    ''' routes requests to it.
    ''' </summary>
    Private ReadOnly Port As Integer = Start()

    ''' <summary>
    ''' Binding to port 0 lets the system choose an unused port. The listener stops at once, so
    ''' nothing listens there until something else binds it.
    ''' </summary>
    Private Function FreePort() As Integer
        Dim probe As New Sockets.TcpListener(IPAddress.Loopback, 0)
        probe.Start()
        FreePort = CType(probe.LocalEndpoint, IPEndPoint).Port
        probe.Stop()
    End Function

    ''' <summary>
    ''' Writes Data to a temp file and starts the server on a background thread with that file and
    ''' port. It then tries to connect up to 100 times, 100 ms apart (about 10 seconds), and returns
    ''' the port either way.
    ''' </summary>
    Private Function Start() As Integer
        Dim file As String = IO.Path.GetTempFileName()
        IO.File.WriteAllText(file, Data)
        Start = FreePort()
        Dim args() As String = {file, CStr(Start)}
        ' A background thread does not keep the test process alive after the last test.
        Dim server As New Threading.Thread(Sub() ReminderListServer.ReminderListServer.Main(args))
        server.IsBackground = True
        server.Start()
        For i As Integer = 1 To 100
            Try
                ' A successful connect means the server is listening, and the connection is closed
                ' at once.
                Using client As New Sockets.TcpClient("127.0.0.1", Start)
                End Using
                Exit For
            Catch ex As Sockets.SocketException
                Threading.Thread.Sleep(100)
            End Try
        Next
    End Function

    Sub UseService()
        ' The service proxy's requests go through WebRequest.DefaultWebProxy, so pointing it at
        ' Port sends them to the server from Start.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", Port)
    End Sub

    Sub UseStoppedService()
        ' A fresh free port has no listener, so every service call fails and frmMain shows its
        ' connection message.
        WebRequest.DefaultWebProxy = New WebProxy("127.0.0.1", FreePort())
    End Sub

    ''' <summary>Stores UserID where frmMain keeps it, and opens the main window as the program does.</summary>
    Function StartProgram(ByVal UserID As String) As frmMain
        ' The text is stored as given. An empty one makes frmMain's UserID getter fail to parse,
        ' so it reads as Guid.Empty.
        Microsoft.Win32.Registry.LocalMachine.CreateSubKey("SOFTWARE\Gartenex\ReminderList").SetValue("UserID", UserID)
        Dim form As New frmMain
        form.Show()
        ' Pending window messages are handled before the test starts clicking.
        Application.DoEvents()
        Return form
    End Function

    Function StoredUserID() As String
        Return CStr(Microsoft.Win32.Registry.LocalMachine.OpenSubKey("SOFTWARE\Gartenex\ReminderList").GetValue("UserID"))
    End Function

    Function Rows(ByVal Form As frmMain) As String()
        Return Form.lstReminderList.Items.Cast(Of ListViewItem).Select(Function(row) row.Text).ToArray()
    End Function

    Function ItemNames(ByVal Form As frmMain) As String()
        ' The private array is read by reflection. If it is Nothing, Select throws, so call this
        ' only while the list has entries.
        Dim items = CType(GetType(frmMain).GetProperty("ReminderListItems", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(Form), ReminderListServices.ReminderListItem())
        Return items.Select(Function(item) item.Name).ToArray()
    End Function
End Module

''' <summary>
''' Answers the modal dialogs that open while it lives: an InputBox gets the next answer and OK, a
''' message box is closed with OK and its text kept in Messages.
''' </summary>
Friend Class Dialogs
    Implements IDisposable
    Public ReadOnly Messages As New List(Of String)
    Private ReadOnly Answers As Queue(Of String)
    ''' <summary>
    ''' A Windows Forms timer ticks on the UI thread, and a modal dialog's message loop keeps it
    ''' ticking while the test's click waits.
    ''' </summary>
    Private WithEvents Timer As New Timer With {.Interval = 50}

    ''' <summary>
    ''' Answers are used in order, one per InputBox.
    ''' </summary>
    Sub New(ByVal ParamArray Answers() As String)
        Me.Answers = New Queue(Of String)(Answers)
        Timer.Start()
    End Sub

    ''' <summary>
    ''' A modal form with a TextBox is taken as an InputBox and any other as a message box, whose
    ''' text is read from its private msgbox_text field. Either way, its OK button is clicked to
    ''' close it.
    ''' </summary>
    Private Sub Timer_Tick(ByVal sender As Object, ByVal e As EventArgs) Handles Timer.Tick
        For Each dialog As Form In Application.OpenForms.Cast(Of Form).Where(Function(f) f.Modal).ToArray()
            Dim input As TextBox = dialog.Controls.OfType(Of TextBox).FirstOrDefault()
            If input Is Nothing Then
                Messages.Add(CStr(dialog.GetType().GetField("msgbox_text", BindingFlags.NonPublic Or BindingFlags.Instance).GetValue(dialog)))
            Else
                ' Dequeue throws when more InputBoxes open than answers were given.
                input.Text = Answers.Dequeue()
            End If
            dialog.Controls.OfType(Of Button).First(Function(b) b.Text = "OK").PerformClick()
        Next
    End Sub

    Sub Dispose() Implements IDisposable.Dispose
        ' Once the timer is gone, dialogs opened later stay open.
        Timer.Dispose()
    End Sub
End Class
