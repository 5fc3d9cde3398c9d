' Runs a phone front end that links the device to a web account, downloads a reminder list and
' deletes checked items through a web service. The account link is a Guid kept in a field and
' mirrored in a registry value under the local machine hive; an empty Guid means the phone is
' unlinked and disables the list commands. Each command handler clears InputActive on entry and
' sets it again on every exit path, so menus are disabled while a service call is running. The
' mnuMostLikely item's caption is set after each step to the next likely command (connect, then
' get, then put), and clicking it runs whichever handler has that caption.
Imports OpenNETCF.Win32
Imports ReminderList.ReminderListServices


Public Class frmMain
    Inherits System.Windows.Forms.Form

    Public Sub New()
        MyBase.New()

        'This call is required by the Windows Form Designer.
        InitializeComponent()

    End Sub

    ''' <summary>
    ''' Shown by each handler whose service call throws, after which that handler sets InputActive
    ''' back to True and returns early.
    ''' </summary>
    Private Sub ShowCommError()
        MsgBox("Unable to connect to ReminderList Service. Please check your Internet connection and try again.")
    End Sub

    Private blnInputActive As Boolean = False
    ''' <summary>
    ''' Setting this to False disables the menus while a handler works, and setting it to True
    ''' enables them again.
    ''' </summary>
    Public Property InputActive() As Boolean
        Get
            Return Me.blnInputActive
        End Get
        Set(ByVal Value As Boolean)
            Me.blnInputActive = Value
            mnuMostLikely.Enabled = blnInputActive
            mnuMenu.Enabled = blnInputActive
            Dim menuItem As MenuItem
            For Each menuItem In mnuMenu.MenuItems
                menuItem.Enabled = blnInputActive
            Next
            ' Get List and Put List stay disabled while no UserID is linked.
            If Me.guidUserID.Equals(Guid.Empty) Then
                mnuGetList.Enabled = False
                mnuPutList.Enabled = False
            End If
        End Set
    End Property

    ''' <summary>
    ''' Holds the items from the last download, in the same order as the rows of lstReminderList, so
    ''' a row index is also an index into this array.
    ''' </summary>
    Private Property ReminderListItems() As ReminderListItem()
        Get
            Return Me.arrReminderListItems
        End Get
        Set(ByVal Value As ReminderListItem())
            Me.arrReminderListItems = Value
        End Set
    End Property

    ''' <summary>
    ''' Rebuilds the array without the element at Index by copying the parts before and after it.
    ''' For example, with 5 items and Index 2, elements 0 and 1 are copied to 0 and 1, and elements
    ''' 3 and 4 are copied to 2 and 3. Removing the only element leaves the property Nothing rather
    ''' than an empty array, and callers test for both.
    ''' </summary>
    Private Sub RemoveReminderListItem(ByVal Index As Integer)
        If 0 <= Index <= Me.ReminderListItems.GetUpperBound(0) _
        Then
            If Me.ReminderListItems.Length = 1 Then
                Me.ReminderListItems = Nothing
            Else
                Dim arrReminderListItem(Me.ReminderListItems.Length - 2) As ReminderListItem
                If Index > 0 Then
                    Array.Copy(Me.ReminderListItems, 0, arrReminderListItem, _
                               0, Index)
                End If
                If Index < (Me.ReminderListItems.Length - 1) Then
                    Array.Copy(Me.ReminderListItems, Index + 1, _
                               arrReminderListItem, Index, _
                               Me.ReminderListItems.Length - Index - 1)
                End If
                Me.ReminderListItems = arrReminderListItem
            End If
        End If
    End Sub

    Private objReminderListServices As ReminderListServices.ReminderListServices
    ''' <summary>
    ''' Creates the service proxy on first use and reuses that one instance for every later call.
    ''' </summary>
    Private ReadOnly Property RLS() As ReminderListServices.ReminderListServices
        Get
            If objReminderListServices Is Nothing Then
                objReminderListServices = New ReminderListServices.ReminderListServices
            End If
            Return objReminderListServices
        End Get
    End Property

    Private guidUserID As Guid

    ''' <summary>
    ''' The getter reads the registry only while the field is empty. If the key or value is missing,
    ''' or the string is not a Guid, the exception is swallowed and Guid.Empty is returned, so the
    ''' next call reads the registry again.
    ''' </summary>
    Private Property UserID() As Guid
        Get
            If Me.guidUserID.Equals(Guid.Empty) Then
                Dim objRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Gartenex\ReminderList")
                Try
                    Me.guidUserID = New Guid(CStr(objRegKey.GetValue("UserID")))
                Catch exp As Exception
                Finally
                    If Not objRegKey Is Nothing Then objRegKey.Close()
                End Try
            End If
            Return Me.guidUserID
        End Get
        Set(ByVal Value As Guid)
            Me.guidUserID = Value
            ' CreateSubKey makes sure the key exists, and the key is then opened writable to store
            ' the value. Registry errors are ignored, so the field can change even if nothing is
            ' saved.
            Try
                Registry.LocalMachine.CreateSubKey("SOFTWARE\Gartenex\ReminderList").Close()
                Dim objRegKey As RegistryKey = Registry.LocalMachine.OpenSubKey("SOFTWARE\Gartenex\ReminderList", True)
                objRegKey.SetValue("UserID", Value.ToString())
                objRegKey.Close()
            Catch exp As Exception
            End Try
        End Set
    End Property

    Private arrReminderListItems As ReminderListItem()

    ''' <summary>
    ''' Exchanges the temporary ID shown on the web site for the permanent UserID and stores it.
    ''' </summary>
    Private Sub mnuConnectPhone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuConnectPhone.Click
        Dim strTempID As String
        Dim tempID As Integer
        InputActive = False
        Try
            strTempID = InputBox("Enter 5-digit ID from web", "Enter ID")
            If strTempID.Trim.Length > 0 Then
                Try
                    ' If parsing fails, tempID stays 0 and the range check below rejects it. For
                    ' example, "0123" parses to 123 and is rejected, while "12345" is accepted.
                    tempID = Integer.Parse(strTempID)
                Catch exp As Exception
                End Try
                If tempID < 10000 OrElse tempID > 99999 Then
                    MsgBox("ID should be exactly 5 digits. Please try again.")
                Else
                    Dim newUserID As Guid
                    Try
                        newUserID = RLS.GetUserIDFromTempID(tempID)
                    Catch exp As Exception
                        Me.ShowCommError()
                        InputActive = True
                        Exit Sub
                    End Try
                    ' An empty Guid from the service means it did not recognise the temporary ID,
                    ' so nothing is stored.
                    If newUserID.Equals(Guid.Empty) Then
                        MsgBox("Could not obtain ID from web-site. Please enter web-site, get a new ID and try again.")
                    Else
                        Me.UserID = newUserID
                        Me.mnuGetList.Enabled = True
                        Me.mnuPutList.Enabled = True
                        ' Once linked, the next suggested step is downloading the list.
                        Me.mnuMostLikely.Text = Me.mnuGetList.Text
                        MsgBox("Phone is now connected to web-site user account - enjoy!")
                    End If
                End If
            End If
        Catch exp As Exception
        End Try
        InputActive = True
    End Sub

    Private Sub mnuGetList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuGetList.Click
        Dim i As Integer
        Dim lvwItemX As ListViewItem
        InputActive = False
        Try
            Try
                ' The list is fetched for the stored UserID, then every row is rebuilt from the
                ' array in array order, which keeps row and array indices aligned.
                Me.ReminderListItems = _
                    RLS.GetReminderListItems(Me.UserID)
            Catch exp As Exception
                Me.ShowCommError()
                InputActive = True
                Exit Sub
            End Try
            Me.lstReminderList.Items.Clear()
            If Me.ReminderListItems.Length > 0 Then
                For i = 0 To Me.ReminderListItems.Length - 1
                    lvwItemX = New ListViewItem
                    lvwItemX.Text = _
                        Me.ReminderListItems(i).Quantity & " " & _
                        Me.ReminderListItems(i).Name
                    Me.lstReminderList.Items.Add(lvwItemX)
                Next
                ' Selecting the first row also raises SelectedIndexChanged, so the zoom panel is
                ' updated for that row.
                Me.lstReminderList.Focus()
                Me.lstReminderList.Items(0).Focused = True
                Me.lstReminderList.Items(0).Selected = True
                Me.mnuMostLikely.Text = Me.mnuPutList.Text
            End If
        Catch exp As Exception
        End Try
        InputActive = True
    End Sub

    ''' <summary>
    ''' Sends the checked rows to the service for deletion, then removes them locally and keeps
    ''' focus near where it was.
    ''' </summary>
    Private Sub mnuPutList_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuPutList.Click
        Dim arrCheckedItems As ReminderListItem()
        Dim intCheckedCount As Integer
        Dim intCheckedIndex As Integer = 0
        Dim intFocusedItemNr As Integer
        InputActive = False
        Try
            Try
                ' If no row has focus, the exception is swallowed and the focused index stays 0.
                intFocusedItemNr = Me.lstReminderList.FocusedItem.Index
            Catch exp As Exception
            End Try
            ' The first pass only counts checked rows, so the array can be sized exactly. The
            ' second pass fills it from the end, so arrCheckedItems holds the items in reverse
            ' list order.
            For i As Integer = Me.lstReminderList.Items.Count - 1 To 0 Step -1
                If Me.lstReminderList.Items(i).Checked Then
                    intCheckedCount = intCheckedCount + 1
                End If
            Next
            If intCheckedCount > 0 Then
                ReDim arrCheckedItems(intCheckedCount - 1)
                For i As Integer = Me.lstReminderList.Items.Count - 1 To 0 Step -1
                    If Me.lstReminderList.Items(i).Checked Then
                        arrCheckedItems(intCheckedIndex) = Me.ReminderListItems(i)
                        intCheckedIndex += 1
                    End If
                Next
                Try
                    ' Local rows are removed only after the service call succeeds, so a failed
                    ' call leaves the list unchanged.
                    RLS.DeleteItemsFromReminderList(arrCheckedItems)
                Catch exp As Exception
                    Me.ShowCommError()
                    InputActive = True
                    Exit Sub
                End Try
                ' Removing from the last row back to the first keeps the lower indices valid for
                ' both the list and the array. Each removed row above the focused one shifts the
                ' focus index down by one. For example, with focus on 3 and rows 4 and 1 checked,
                ' removing 4 changes nothing and removing 1 moves focus to 2. If the focused row
                ' itself is removed, the same index now points to the row that followed it.
                For i As Integer = Me.lstReminderList.Items.Count - 1 To 0 Step -1
                    If Me.lstReminderList.Items(i).Checked Then
                        Me.lstReminderList.Items.RemoveAt(i)
                        Me.RemoveReminderListItem(i)
                        If i < intFocusedItemNr Then
                            intFocusedItemNr -= 1
                        End If
                    End If
                Next
                If Me.ReminderListItems Is Nothing OrElse _
                Me.ReminderListItems.Length = 0 Then
                    Me.mnuMostLikely.Text = Me.mnuGetList.Text
                Else
                    ' The focused index is clamped when the removed rows were at the end of the
                    ' list.
                    If intFocusedItemNr >= Me.lstReminderList.Items.Count Then
                        intFocusedItemNr = Me.lstReminderList.Items.Count - 1
                    End If
                    Me.lstReminderList.Focus()
                    Me.lstReminderList.Items(intFocusedItemNr).Focused = True
                    Me.lstReminderList.Items(intFocusedItemNr).Selected = True
                End If
            End If
        Catch exp As Exception
        End Try
        InputActive = True
    End Sub

    Private Sub mnuExit_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuExit.Click
        Me.Dispose()
    End Sub

    ''' <summary>
    ''' Dispatches by comparing captions. If two of the compared captions were equal, the first
    ''' matching case would win.
    ''' </summary>
    Private Sub mnuMostLikely_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuMostLikely.Click
        Try
            Select Case Me.mnuMostLikely.Text
                Case Me.mnuConnectPhone.Text
                    Me.mnuConnectPhone_Click(sender, e)
                Case Me.mnuGetList.Text
                    Me.mnuGetList_Click(sender, e)
                Case Me.mnuPutList.Text
                    Me.mnuPutList_Click(sender, e)
            End Select
        Catch exp As Exception
        End Try
    End Sub

    Private Sub frmMain_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        Try
            ' Reading UserID here loads the stored link from the registry. The captions and
            ' enabled states decide which commands are offered at start.
            If Me.UserID.Equals(Guid.Empty) Then
                Me.mnuMostLikely.Text = Me.mnuConnectPhone.Text
                Me.mnuGetList.Enabled = False
                Me.mnuPutList.Enabled = False
            Else
                Me.mnuMostLikely.Text = Me.mnuGetList.Text
            End If
        Catch exp As Exception
        End Try
    End Sub

    Private Sub mnuHelp_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuHelp.Click
        Dim objHelp As New frmHelp
        objHelp.Show()
    End Sub

    ''' <summary>
    ''' Storing Guid.Empty overwrites the registry value, so the next start also finds the phone
    ''' unlinked.
    ''' </summary>
    Private Sub mnuDisconnectPhone_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuDisconnectPhone.Click
        InputActive = False
        Try
            Me.UserID = Guid.Empty
            Me.mnuGetList.Enabled = False
            Me.mnuPutList.Enabled = False
            Me.mnuMostLikely.Text = Me.mnuConnectPhone.Text
            MsgBox("Phone is now disconnected from web-site user account - bye!")
        Catch exp As Exception
        End Try
        InputActive = True
    End Sub

    Private Sub mnuCheck_Click(ByVal sender As System.Object, ByVal e As System.EventArgs)
        Try
            Me.guidUserID = RLS.GetUserIDFromTempID(12345)
            MsgBox("UserID: " & Me.guidUserID.ToString())
        Catch exp As Exception
            MsgBox("Exception: " & exp.Message)
        End Try
    End Sub

    Private pHelpForm As frmHelp


    ''' <summary>
    ''' Reuses a single help form across calls, unlike mnuHelp_Click, which creates a new form on
    ''' each click.
    ''' </summary>
    Public Sub ShowHelp(ByVal HelpItem As frmHelp.HelpItem)

        If pHelpForm Is Nothing Then
            pHelpForm = New frmHelp
        End If

        pHelpForm.ShowHelp(HelpItem)
        pHelpForm.Show()
    End Sub

    Private Sub mnuUserGuide_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuUserGuide.Click
        Me.ShowHelp(frmHelp.HelpItem.UserGuide)

    End Sub

    Private Sub mnuAbout_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles mnuAbout.Click
        Me.ShowHelp(frmHelp.HelpItem.About)

    End Sub

    Private Sub lstReminderList_SelectedIndexChanged(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles lstReminderList.SelectedIndexChanged
        ' Texts longer than 18 characters are shown whole in the overlay panel.
        ' Removing or clearing the focused row leaves no FocusedItem.
        If Not Me.lstReminderList.FocusedItem Is Nothing AndAlso _
        Not Me.lstReminderList.FocusedItem.Text Is Nothing AndAlso _
        Me.lstReminderList.FocusedItem.Text.Length > 18 Then
            Me.lblZoom.Text = Me.lstReminderList.FocusedItem.Text
            Me.pnlZoom.Visible = True
        Else
            Me.pnlZoom.Visible = False
        End If
    End Sub

    Private Sub lstReminderList_ItemActivate(ByVal sender As Object, ByVal e As System.EventArgs) Handles lstReminderList.ItemActivate
    End Sub
End Class
