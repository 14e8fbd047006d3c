''' <summary>
''' Cooker status held as a DataSet, with a change-notification event.
''' </summary>
Public Interface ICookerSetup
    Event CookerStatusChanged As EventHandler
    Property CookerStatus As DataSet
End Interface
