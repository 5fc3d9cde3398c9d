Imports System.Xml


''' <summary>
''' Backs the base provider's XmlDocument with a file: DoLoad reads XMLFileName into DataSource, and
''' DoSave writes DataSource back to it.
''' </summary>
Public MustInherit Class XMLDataProviderFile
    'This encapsulates simple XML providers like GeoCachingData.xml
    Inherits XMLDataProviderBase

#Region " Overrides support "
    Private strXMLFileName As String
    Sub New(ByVal XMLFileName As String)
        Me.XMLFileName = XMLFileName
    End Sub
    Property XMLFileName() As String
        Get
            Return strXMLFileName
        End Get
        Set(ByVal Value As String)
            strXMLFileName = Value
        End Set
    End Property
    Public Overrides Sub DoLoad()
        ' A missing or unreadable file throws here, and the base Load handles that by calling
        ' Reset.
        Me.DataSource.Load(Me.XMLFileName)
    End Sub
    Public Overrides Sub DoSave()
        Me.DataSource.Save(Me.XMLFileName)
    End Sub
#End Region

End Class
