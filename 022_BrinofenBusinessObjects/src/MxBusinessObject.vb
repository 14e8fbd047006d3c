Imports Brinofen.Common.Data
Imports Brinofen.Common.Domain
Imports CN = Brinofen.Common.MxNamingConventions
Imports System.Xml.Serialization

''' <summary>
''' Base class for all strongly typed Brinofen business objects.
''' </summary>
<Serializable()> _
Public MustInherit Class MxBusinessObject : Inherits EntityBase

End Class
