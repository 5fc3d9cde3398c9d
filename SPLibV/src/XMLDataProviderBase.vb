Imports System.IO
Imports System.Xml


Public MustInherit Class XMLDataProviderBase
    'This encapsulates simple XML providers
    'Support different types of formats of storage
    'WARNING: This module is optimised for performance and NOT compatibility with the default XMLDataProvider class (for .NET) which
    'regenearates whole structure frame when the file is saved!

    'A data updated event that will fire in case any data is updated in this component due to extenal events
    'This can be used for update databinding etc.
    Public Event DataUpdated()

#Region " Overrides support "
    'The following must be overridden by the inheritor of this module!
    Public MustOverride Sub DoReset()
    Public MustOverride Sub DoLoad()
    Public MustOverride Sub DoSave()
#End Region

#Region " Properties "
    'Primary xml data source
    'The DataSource() will automatically be Reset (alle file stuctured will be lost) and the new DataSource will automatically be Saved.
    Private WithEvents xmlDataSource As XmlDocument
    Private bolLoadInProgress As Boolean
    Private bolResetInProgress As Boolean
    Private bolSaveInProgress As Boolean
    Private bolHasChanges As Boolean
    Property LoadInProgress() As Boolean
        Get
            Return bolLoadInProgress
        End Get
        Set(ByVal Value As Boolean)
            bolLoadInProgress = Value
        End Set
    End Property
    Property ResetInProgress() As Boolean
        Get
            Return bolResetInProgress
        End Get
        Set(ByVal Value As Boolean)
            bolResetInProgress = Value
        End Set
    End Property
    Property SaveInProgress() As Boolean
        Get
            Return bolSaveInProgress
        End Get
        Set(ByVal Value As Boolean)
            bolSaveInProgress = Value
        End Set
    End Property
    Property HasChanges() As Boolean
        Get
            Return bolHasChanges
        End Get
        Set(ByVal Value As Boolean)
            bolHasChanges = Value

            'Start waiting for an update to create
            tmrSave.Enabled = Value
        End Set
    End Property

    Private dteWaitingTimeBeforeSave As Date = (New Date).AddSeconds(3)
    Property WaitingTimeBeforeSave() As Date
        Get
            Return dteWaitingTimeBeforeSave
        End Get
        Set(ByVal Value As Date)
            dteWaitingTimeBeforeSave = Value
        End Set
    End Property
#End Region

#Region " Methods "

    Private Sub xmlDataSource_NodesUpdated(sender As Object, e As XmlNodeChangedEventArgs) Handles xmlDataSource.NodeChanged, xmlDataSource.NodeRemoved, xmlDataSource.NodeInserted
        If LoadInProgress Then
            'We can not interupt an ongoing load prosess. Also it is most likely
            'a loader that created these events. So dont wait for new updates this time.
            Exit Sub
        End If

        'Start the save process when current DataSouce has been updated.
        HasChanges = True
    End Sub
    Public Property DataSource() As XmlDocument
        Get
            'Should take care of an autoload if value has not allready been read!
            If (xmlDataSource Is Nothing) Then
                Me.DataSource = New XmlDocument
                Load()
            End If
            Return xmlDataSource
        End Get
        Set(ByVal Value As XmlDocument)
            xmlDataSource = Value
        End Set
    End Property
    Private WithEvents tmrSave As New System.Windows.Forms.Timer
    Sub New()
        tmrSave.Interval = CInt(DateDiff(DateInterval.Second, New Date, WaitingTimeBeforeSave) * 1000)
    End Sub
    Private Sub tmrSave_Tick(sender As Object, e As EventArgs) Handles tmrSave.Tick
        If SaveInProgress Then
            'Well. We are allready waiting for the save process to finish!
            Exit Sub
        End If

        'The tmrSave waiting time is over. We start sending any updates to disk
        Save()
    End Sub
    Sub Reset()
        'We are resetting in memory data
        ResetInProgress = True

        DataSource = New XmlDocument
        DoReset()

        'We always save it directly so programmers wont forget it!
        Save()

        ResetInProgress = False
    End Sub
    Sub Load()
        LoadInProgress = True
        Try
            'Protect against bug
            DoLoad()
        Catch ex As Exception
            Reset()
        Finally
            LoadInProgress = False
        End Try
    End Sub
    Sub Save()
        SaveInProgress = True

        'We have to precatch the HasChanges value because during the saving process
        'we get events that is going to set it HasChanges = True!
        Dim bolHasChangesCached As Boolean = HasChanges
        HasChanges = False

        Try
            DoSave()
        Finally
            SaveInProgress = False
        End Try

        'Notify outside listenere
        'Respond only in case there is a real file change response
        '(like GeoCacheBookMark and not just LogOn / LogOff)
        If bolHasChangesCached Then
            RaiseEvent DataUpdated()
        End If
    End Sub
#End Region

End Class
