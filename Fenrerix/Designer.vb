' Gives design-time HTML for the KolorPicker control by setting its EvalCopyDetected flag and then
' rendering it, and defines an attribute that holds one string set through its constructor.
Namespace Fenrerix

    Public Class KPDesigner
        Inherits System.Web.UI.Design.ControlDesigner

        Public Overrides Function GetDesignTimeHtml() As String
            Dim k As Fenrerix.KolorPicker = CType(Component, Fenrerix.KolorPicker)
            ' Set before RenderKolorPicker runs, so any rendering that checks this flag sees true.
            k.EvalCopyDetected = True
            Return k.RenderKolorPicker()
        End Function

    End Class

End Namespace

Namespace Aspose.Obfuscator
    Public Class Watermark
        Inherits Attribute

        Public Sub New(ByVal b As String)
            _value = b
        End Sub

        Private _value As String
        ''' <summary>
        ''' Reads and writes the same field the constructor fills.
        ''' </summary>
        Public Overridable Property a() As String
            Get
                Return _value
            End Get
            Set(ByVal Value As String)
                _value = Value
            End Set
        End Property

    End Class
End Namespace
