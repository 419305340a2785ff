' Stand-in for the maker's framework (Jallavik.Framework.Data.JSON.JSON): the JSON reader. The text is
' read by .NET's JavaScriptSerializer; objects come back as Dictionary(Of String, Object), arrays as
' ArrayList.
Imports System.Collections
Imports System.Web.Script.Serialization

Namespace Jallavik.Framework.Data.JSON

    Public Class JSON

        Private Shared mInstance As New JSON

        Public Shared ReadOnly Property Instance() As JSON
            Get
                Return mInstance
            End Get
        End Property

        ''' <summary>
        ''' Legge un testo JSON: oggetti come Dictionary(Of String, Object), vettori come ArrayList.
        ''' </summary>
        Public Function Parse(ByVal sJSON As String) As Object
            Dim js As New JavaScriptSerializer
            js.MaxJsonLength = Integer.MaxValue
            Return priConverti(js.DeserializeObject(sJSON))
        End Function

        Private Function priConverti(ByVal o As Object) As Object
            If TypeOf o Is IDictionary(Of String, Object) Then
                Dim d As New Dictionary(Of String, Object)
                For Each kv As KeyValuePair(Of String, Object) In CType(o, IDictionary(Of String, Object))
                    d.Add(kv.Key, priConverti(kv.Value))
                Next
                Return d
            ElseIf TypeOf o Is IEnumerable AndAlso Not TypeOf o Is String Then
                Dim al As New ArrayList
                For Each x As Object In CType(o, IEnumerable)
                    al.Add(priConverti(x))
                Next
                Return al
            End If
            Return o
        End Function

    End Class

End Namespace
