''' <summary>
''' Dynamically loads the requested assembly and creates a POS object
''' </summary>
Public Class ComprisLoader
    'define type of Compris - Compris, ComprisMissouria, ComprisMontucky, ...
    ReadOnly _comprisVariantTypeName As String

    ''' <summary>
    ''' A null or empty name falls back to the base "Compris" type, so the loader always has a type
    ''' name to resolve.
    ''' </summary>
    Public Sub New(ByVal comprisVariantTypeName As String)
        If String.IsNullOrEmpty(comprisVariantTypeName) Then
            _comprisVariantTypeName = "Compris"
            Return
        End If

        _comprisVariantTypeName = comprisVariantTypeName
    End Sub

    Public Function LoadPos(connectionString As String, filePath As String, Optional daysBeforeArchivesObsolete As Integer = 30) As MxCompris.Compris
        ' The variant needs a public constructor taking (String, String, SqlDbFactory, Integer) in
        ' this order, or CreateInstance throws. It must also derive from MxCompris.Compris for the
        ' return conversion.
        Return Activator.CreateInstance(GetComprisPosType(), {connectionString, filePath, New Brinofen.Common.Data.SqlDbFactory(),
                                              daysBeforeArchivesObsolete})
        'GetComprisPosType: set type of Compris
    End Function

    Private Function GetComprisPosType() As System.Type 'define the type of Compris

        ' GetType returns Nothing rather than throwing when the name does not match, hence the
        ' check.
        Dim compt = Reflection.Assembly.Load("Brinofen.POS.Compris").GetType(GetFullTypeNameFromShortName())
        If IsNothing(compt) Then
            Throw New ApplicationException(String.Format("Unable to to create Instance of Compris POS Type [{0}]", GetFullTypeNameFromShortName()))
        End If
        Return compt
    End Function

    Private Function GetFullTypeNameFromShortName() As String
        ' For example, "ComprisMissouria" resolves to
        ' "Brinofen.POS.Compris.MxCompris.ComprisMissouria".
        Return "Brinofen.POS.Compris" & "." & "MxCompris" & "." & _comprisVariantTypeName 'Brinofen.POS.Compris.MxCompris.Compris
    End Function

End Class
