Imports System.Web
Imports System.Web.Script.Serialization
Imports Cylaza.Mediware.CAS.Core

''' <summary>
''' The data of the page's pickers: Lookup.ashx?kind=store&amp;term=text answers the medical
''' stores, and kind=fee the fee services, whose name holds the text, as JSON
''' [{"code": ..., "label": ...}].
''' </summary>
Public Class Lookup
    Implements IHttpHandler

    Public ReadOnly Property IsReusable As Boolean Implements IHttpHandler.IsReusable
        Get
            Return True
        End Get
    End Property

    Public Sub ProcessRequest(context As HttpContext) Implements IHttpHandler.ProcessRequest
        Dim theatreBll As New TheaterBLL
        Dim term As String = If(context.Request.QueryString("term"), "")
        Dim rows As DataTable = If(context.Request.QueryString("kind") = "store", theatreBll.GetMedicalStores(term), theatreBll.GetFeeServices(term))
        Dim items = rows.Rows.Cast(Of DataRow)().Select(Function(row) New Dictionary(Of String, Object) From {{"code", row("code")}, {"label", row("label")}})
        context.Response.ContentType = "application/json"
        context.Response.Write(New JavaScriptSerializer().Serialize(items.ToList()))
    End Sub

End Class
