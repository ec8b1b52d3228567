Imports System.Web.UI

''' <summary>
''' The UpdatePanel of .NET 4 takes HTML attributes such as style and writes them on its element;
''' Mono's does not and refuses the page. web.config maps asp:UpdatePanel to this class, which
''' does what .NET 4 does.
''' </summary>
Public Class StyledUpdatePanel
    Inherits UpdatePanel
    Implements IAttributeAccessor

    Private ReadOnly _attributes As New Dictionary(Of String, String)

    Public Function GetAttribute(key As String) As String Implements IAttributeAccessor.GetAttribute
        Return If(_attributes.ContainsKey(key), _attributes(key), Nothing)
    End Function

    Public Sub SetAttribute(key As String, value As String) Implements IAttributeAccessor.SetAttribute
        _attributes(key) = value
    End Sub

    ' The attributes added here go on the element that the UpdatePanel opens next.
    Protected Overrides Sub Render(writer As HtmlTextWriter)
        For Each attribute In _attributes
            writer.AddAttribute(attribute.Key, attribute.Value)
        Next
        MyBase.Render(writer)
    End Sub

End Class
