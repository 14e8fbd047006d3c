''' <summary>
''' In-memory ISwitchingDevice whose switch states live in a sorted dictionary, created on first use
''' with addresses 8, 4, 2 and 1 all off. Switch on any other address adds a new entry, because the
''' dictionary indexer setter adds missing keys, while SwitchState on an address never switched
''' throws KeyNotFoundException. Enabled is only stored.
''' </summary>
Public Class SwitchingDeviceBase
    Implements ISwitchingDevice

    Private _state As SortedDictionary(Of Integer, Boolean)
    Protected ReadOnly Property State() As SortedDictionary(Of Integer, Boolean)
        Get
            If _state Is Nothing Then
                _state = New SortedDictionary(Of Integer, Boolean)
                _state.Add(8, False)
                _state.Add(4, False)
                _state.Add(2, False)
                _state.Add(1, False)
            End If
            Return _state
        End Get
    End Property

    Private _enabled As Boolean
    Public Overridable Property Enabled() As Boolean Implements ISwitchingDevice.Enabled
        Get
            Return _enabled
        End Get
        Set(ByVal value As Boolean)
            _enabled = value
        End Set
    End Property

    Public Overridable Sub [Switch](ByVal address As Integer, ByVal [on] As Boolean) Implements ISwitchingDevice.Switch
        State(address) = [on]
    End Sub

    Public Overridable Function SwitchState(ByVal address As Integer) As Boolean Implements ISwitchingDevice.SwitchState
        Return State(address)
    End Function
End Class
