''' <summary>
''' Generic notifier whose type argument must derive from ProgressEventArgs.
''' </summary>
Public Interface IProgressNotifier(Of TEvent As ProgressEventArgs)

#Region " Methods "
    Sub NotifyProgress()

#End Region
End Interface
