Imports System.Web.Script.Serialization

Public Class JsonParser
    ''' <summary>
    ''' Objects come back as Dictionary(Of String, Object), arrays as Object(), so fields are read late-bound.
    ''' </summary>
    Public Shared Function JsonDeserialize(text As String) As Object
        Return New JavaScriptSerializer().DeserializeObject(text)
    End Function
End Class
