Imports System.Xml


''' <summary>
''' Keeps the XML in memory as a string: DoLoad parses XMLString, and DoSave writes the current
''' document back into XMLString.
''' </summary>
Public MustInherit Class XMLDataProviderString
    'This encapsulates simple XML providers like GeoCachingData.xml
    Inherits XMLDataProviderBase

#Region " Overrides support "
    Private strXMLString As String
    Sub New(ByVal XMLString As String)
        Me.XMLString = XMLString
    End Sub
    Property XMLString() As String
        Get
            Return strXMLString
        End Get
        Set(ByVal Value As String)
            strXMLString = Value
        End Set
    End Property
    Public Overrides Sub DoLoad()
        ' An empty or malformed string makes LoadXml throw; the base Load then calls Reset.
        Me.DataSource.LoadXml(Me.XMLString)
    End Sub
    Public Overrides Sub DoSave()
        ' After each save, XMLString holds the whole current document as text.
        Me.XMLString = Me.DataSource.OuterXml
    End Sub
#End Region

End Class
