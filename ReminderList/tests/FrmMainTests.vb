Imports System.IO

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Each test stores a UserID through StartProgram, clicks menu items with PerformClick and reads
''' the form's controls. Parallel runs are off because all tests share one registry value and
''' WebRequest.DefaultWebProxy.
''' </summary>
Public Class FrmMainTests
    ''' <summary>
    ''' Must match the text of frmMain.ShowCommError exactly, because Dialogs.Messages is compared
    ''' string for string.
    ''' </summary>
    Private Const CommError As String = "Unable to connect to ReminderList Service. Please check your Internet connection and try again."

    <Fact>
    Public Sub Start_SoftKeyReadsConnectPhoneWithoutUserIDAndGetListWithOne()
        ' An empty stored value makes New Guid throw inside the UserID getter. The catch leaves
        ' Guid.Empty, so Load disables both list commands.
        Using form = StartProgram("")
            Assert.Equal("Connect Phone", form.mnuMostLikely.Text)
            Assert.False(form.mnuGetList.Enabled OrElse form.mnuPutList.Enabled)
        End Using
        Using form = StartProgram(UserA)
            Assert.Equal("Get List", form.mnuMostLikely.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectPhone_StoresTheAccountsUserID()
        UseService()
        ' 11111 is UserA's TempID in the service data, so the connect succeeds.
        Using form = StartProgram(""), dialogs As New Dialogs("11111")
            form.mnuConnectPhone.PerformClick()
            Assert.Equal({"Phone is now connected to web-site user account - enjoy!"}, dialogs.Messages)
            Assert.True(form.mnuGetList.Enabled AndAlso form.mnuPutList.Enabled)
            Assert.Equal("Get List", form.mnuMostLikely.Text)
        End Using
        ' The setter writes the Guid's ToString text, which for this value is the same lowercase
        ' text as UserA.
        Assert.Equal(UserA, StoredUserID())
        ' A new form is used rather than StartProgram, so the registry keeps what Connect Phone
        ' wrote and Load reads it back.
        Using form As New frmMain
            form.Show()
            Assert.Equal("Get List", form.mnuMostLikely.Text)
        End Using
    End Sub

    <Fact>
    Public Sub ConnectPhone_RejectsAWrongIDAnUnknownIDAndAStoppedService()
        UseService()
        ' Each answer fails in its own way: 1234 parses below 10000, 54321 is no account's TempID
        ' so the service returns an empty Guid, and 11111 is valid but meets the stopped service.
        Using form = StartProgram(""), dialogs As New Dialogs("1234", "54321", "11111")
            form.mnuConnectPhone.PerformClick()
            form.mnuConnectPhone.PerformClick()
            UseStoppedService()
            form.mnuConnectPhone.PerformClick()
            Assert.Equal({"ID should be exactly 5 digits. Please try again.",
                          "Could not obtain ID from web-site. Please enter web-site, get a new ID and try again.",
                          CommError}, dialogs.Messages)
            Assert.False(form.mnuGetList.Enabled OrElse form.mnuPutList.Enabled)
            Assert.Equal("Connect Phone", form.mnuMostLikely.Text)
        End Using
        Assert.Equal("", StoredUserID())
    End Sub

    <Fact>
    Public Sub GetList_ShowsQuantityAndNameRowsWithTheFirstFocused()
        UseService()
        Using form = StartProgram(UserA)
            form.mnuGetList.PerformClick()
            ' Each row is Quantity, a space and Name, in the order the service returned the items.
            Assert.Equal({"2.5 Milk", "1 Whole grain rye bread, sliced"}, Rows(form))
            Assert.True(form.lstReminderList.Items(0).Focused)
            Assert.Equal("Put List", form.mnuMostLikely.Text)
        End Using
    End Sub

    <Fact>
    Public Sub GetList_WithTheServiceStopped_ShowsTheConnectionMessageAndKeepsTheList()
        UseService()
        Using form = StartProgram(UserA), dialogs As New Dialogs()
            form.mnuGetList.PerformClick()
            UseStoppedService()
            ' This call fails before Items.Clear, so the rows from the first call remain.
            form.mnuGetList.PerformClick()
            Assert.Equal({CommError}, dialogs.Messages)
            Assert.Equal({"2.5 Milk", "1 Whole grain rye bread, sliced"}, Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub PutList_DeletesTheCheckedItemsAndKeepsRowsAndItemsAligned()
        UseService()
        Using form = StartProgram(UserB)
            form.mnuGetList.PerformClick()
            ' Row 0 is focused and goes with row 2.
            form.lstReminderList.Items(0).Checked = True
            form.lstReminderList.Items(2).Checked = True
            ' UserB holds Apples, Pears and Plums. Rows are removed from the end, row 2 then row
            ' 0. The focus index 0 is not above row 0, so it stays 0 and lands on the remaining
            ' row.
            form.mnuPutList.PerformClick()
            Assert.Equal({"2 Pears"}, Rows(form))
            ' Reading the private array shows that it lost the same entries as the list.
            Assert.Equal({"Pears"}, ItemNames(form))
            Assert.Equal("Put List", form.mnuMostLikely.Text)
            form.lstReminderList.Items(0).Checked = True
            ' Removing the only entry leaves ReminderListItems as Nothing, which turns the soft
            ' key back to Get List.
            form.mnuPutList.PerformClick()
            Assert.Empty(Rows(form))
            Assert.Equal("Get List", form.mnuMostLikely.Text)
            ' The server deleted all three items, so a new fetch shows no rows.
            form.mnuGetList.PerformClick()
            Assert.Empty(Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub DisconnectPhone_StoresAnEmptyUserIDAndDisablesTheListCommands()
        Using form = StartProgram(UserA), dialogs As New Dialogs()
            form.mnuDisconnectPhone.PerformClick()
            ' The stored text is the ToString form of Guid.Empty, not the empty text that
            ' StartProgram wrote.
            Assert.Equal(Guid.Empty.ToString(), StoredUserID())
            Assert.False(form.mnuGetList.Enabled OrElse form.mnuPutList.Enabled)
            Assert.Equal("Connect Phone", form.mnuMostLikely.Text)
        End Using
    End Sub

    <Fact>
    Public Sub SoftKey_RunsTheCommandItsTextNames()
        UseService()
        ' 33333 is the third account's TempID, and that account holds only Candles.
        Using form = StartProgram(""), dialogs As New Dialogs("33333")
            ' The soft key reads Connect Phone, so the click runs mnuConnectPhone_Click.
            form.mnuMostLikely.PerformClick()
            Assert.Equal("Get List", form.mnuMostLikely.Text)
            form.mnuMostLikely.PerformClick()
            Assert.Equal({"4 Candles"}, Rows(form))
            form.lstReminderList.Items(0).Checked = True
            ' Get List filled the rows and set the text to Put List, so this click deletes the
            ' checked row.
            form.mnuMostLikely.PerformClick()
            Assert.Empty(Rows(form))
        End Using
    End Sub

    <Fact>
    Public Sub Help_ShowsTheUserGuideAndAboutWithTheVersion_BackHidesIt()
        Using form = StartProgram("")
            form.mnuAbout.PerformClick()
            Dim help As frmHelp = Application.OpenForms.OfType(Of frmHelp).Single()
            Dim version As Version = GetType(frmMain).Assembly.GetName().Version
            Assert.Equal("About", help.Text)
            ' The trailing "<" checks that only the major and minor numbers follow the word
            ' Version.
            Assert.Contains("Version " & version.Major & "." & version.Minor & "<", help.HtmlViewer.Source)
            form.mnuUserGuide.PerformClick()
            Assert.Equal(File.ReadAllText(Path.Combine(AppDomain.CurrentDomain.BaseDirectory, "UserGuide.htm")), help.HtmlViewer.Source)
            help.mnuBack.PerformClick()
            Assert.False(help.Visible)
            ' Back hides the form without closing it, so it is disposed here.
            help.Dispose()
        End Using
    End Sub

    <Fact>
    Public Sub SelectingARowLongerThan18Characters_ShowsItWholeInTheZoomPanel()
        UseService()
        Using form = StartProgram(UserA)
            form.mnuGetList.PerformClick()
            ' Row 1 has 31 characters, more than the 18 that SelectedIndexChanged allows before it
            ' shows the zoom panel.
            form.lstReminderList.Items(1).Focused = True
            form.lstReminderList.Items(1).Selected = True
            Assert.True(form.pnlZoom.Visible)
            Assert.Equal("1 Whole grain rye bread, sliced", form.lblZoom.Text)
            form.lstReminderList.Items(0).Focused = True
            ' Deselecting raises SelectedIndexChanged with row 0 focused, and its 8 characters
            ' hide the panel.
            form.lstReminderList.Items(1).Selected = False
            Assert.False(form.pnlZoom.Visible)
        End Using
    End Sub

    <Fact>
    Public Sub Exit_ClosesTheMainWindow()
        ' There is no Using block because mnuExit_Click disposes the form itself.
        Dim form = StartProgram("")
        form.mnuExit.PerformClick()
        Assert.True(form.IsDisposed)
    End Sub

    <Fact>
    Public Sub ServiceClient_BeginEndCallsCarryTheItemsFields()
        UseService()
        Dim service As New ReminderListServices.ReminderListServices
        ' The Begin/End pairs call the service proxy directly. 44444 is UserD's TempID.
        Dim userID As Guid = service.EndGetUserIDFromTempID(service.BeginGetUserIDFromTempID(44444, Nothing, Nothing))
        Assert.Equal(New Guid(UserD), userID)
        Dim items = service.EndGetReminderListItems(service.BeginGetReminderListItems(userID, Nothing, Nothing))
        Dim item = Assert.Single(items)
        ' Only UserD's item sets ReminderListID and DateUpdated in the service data, so these
        ' checks show that those fields reach the client.
        Assert.Equal(New Guid("d1000000-0000-4000-8000-000000000001"), item.ReminderListID)
        Assert.Equal(1.5D, item.Quantity)
        Assert.Equal("Flour", item.Name)
        Assert.Equal(New Date(2026, 12, 2, 10, 30, 0), item.DateUpdated)
        service.EndDeleteItemsFromReminderList(service.BeginDeleteItemsFromReminderList(items, Nothing, Nothing))
        Assert.Empty(service.GetReminderListItems(userID))
    End Sub
End Class
