' Stand-in for OpenNETCF.Windows.Forms: ApplicationEx and HTMLViewer. HTMLViewer renders no HTML:
' it is a read-only text box that shows the Source text whole.
Namespace Windows.Forms

    Public Class ApplicationEx
        Public Shared ReadOnly Property StartupPath() As String
            Get
                Return AppDomain.CurrentDomain.BaseDirectory
            End Get
        End Property
    End Class

    Public Class HTMLViewer
        Inherits System.Windows.Forms.TextBox

        Public Sub New()
            Multiline = True
            Me.ReadOnly = True
            ScrollBars = System.Windows.Forms.ScrollBars.Vertical
        End Sub

        Public Property Source() As String
            Get
                Return Text
            End Get
            Set(ByVal Value As String)
                Text = Value
            End Set
        End Property

        Public Property Url() As String
    End Class

End Namespace
