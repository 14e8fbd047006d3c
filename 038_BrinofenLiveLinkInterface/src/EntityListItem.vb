''' <summary> Used to alert entity dropdown </summary>
Public Class EntityListItem
    Private _entityId As Integer
    Private _entity As String
    Public Property EntityId As Integer
        Get
            Return _entityId
        End Get
        Set(value As Integer)
            _entityId = value
        End Set
    End Property
    Public Property Entity As String
        Get
            Return _entity
        End Get
        Set(value As String)
            _entity = value
        End Set
    End Property

    ''' <summary>
    ''' Parameters share the property names; the body writes the backing fields directly, so no
    ''' setter code runs.
    ''' </summary>
    Public Sub New(EntityId As Integer, Entity As String)
        _entityId = EntityId
        _entity = Entity
    End Sub

    ''' <summary>
    ''' Returns only the name, so list controls that draw items through ToString show the entity
    ''' name and keep EntityId off screen.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return _entity
    End Function

End Class
