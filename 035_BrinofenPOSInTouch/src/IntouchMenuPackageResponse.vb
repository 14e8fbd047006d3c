' Carries the fields parsed from one menu package result file and turns them into XML with
' XmlSerializer, each public field becoming a child element of an IntouchMenuPackageResponse root.
Imports System.IO
Imports System.Xml
Imports System.Xml.Serialization

Public Class IntouchMenuPackageResponse

#Region "Local Variables"

    Public PackageID As String
    Public Response As String
    Public ResponseDateTime As Date
    Public ResponseStoreNumber As String
#End Region
    ''' <summary>
    ''' Return the XML string of this response.
    ''' </summary>

    Public Function CreateXMLResponse() As String
        Dim s As String

        Dim x As New XmlSerializer(Me.GetType())
        Dim ns As New System.Xml.Serialization.XmlSerializerNamespaces()
        ' An empty prefix and namespace keep the serializer from adding xsi and xsd namespace
        ' declarations.
        ns.Add("", "")
        Using stringWriter As New StringWriter

            Dim settings As System.Xml.XmlWriterSettings = New System.Xml.XmlWriterSettings
            settings.OmitXmlDeclaration = True
            Using xmlWriter As XmlWriter = XmlWriter.Create(stringWriter, settings)

                x.Serialize(xmlWriter, Me, ns)

            End Using
            s = stringWriter.ToString
        End Using
        Return s
    End Function
End Class
