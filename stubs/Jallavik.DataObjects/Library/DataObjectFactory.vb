' Stand-in for the maker's data-object library (Jallavik.DataObjects.Library.DataObjectFactory): reads the
' data-object definitions shipped with the program (Resources\DataObjects\<name>.xml in the given folder)
' and creates the data object of a name.
Imports System.IO
Imports System.Xml

Namespace Jallavik.DataObjects.Library

    Public Class DataObjectFactory

        Private mName As String
        Private xmlDefinizioni As New XmlDocument

        Public Sub New(ByVal sName As String, ByVal sFolder As String)
            mName = sName
            xmlDefinizioni.Load(Path.Combine(sFolder, "Resources", "DataObjects", sName & ".xml"))
        End Sub

        ''' <summary>
        ''' Il data object sObjectName delle definizioni.
        ''' </summary>
        Public Function Create(ByVal sObjectName As String) As IDataObject(Of DataSet)
            For Each el As XmlElement In xmlDefinizioni.DocumentElement.SelectNodes("Object")
                If String.Equals(el.GetAttribute("Name"), sObjectName, StringComparison.OrdinalIgnoreCase) Then Return New DataObject(mName, el)
            Next
            Throw New ArgumentException(String.Format("Il data object {0} non e' definito in {1}.", sObjectName, mName))
        End Function

    End Class

End Namespace
