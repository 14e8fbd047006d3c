''' <summary>
''' Maps each CustomisationFunction to at most one MxCustomisation in a dictionary that starts empty
''' and is exposed directly for callers to fill.
''' </summary>
Public Class MxCustomisationSet

    Private _mxCustomisations As IDictionary(Of MxCustomisation.CustomisationFunction, MxCustomisation)


    Public ReadOnly Property MxCustomisations As IDictionary(Of MxCustomisation.CustomisationFunction, MxCustomisation)
        Get
            Return _mxCustomisations
        End Get
    End Property

    Public Sub New()
        _mxCustomisations = New Dictionary(Of MxCustomisation.CustomisationFunction, MxCustomisation)

    End Sub

End Class
