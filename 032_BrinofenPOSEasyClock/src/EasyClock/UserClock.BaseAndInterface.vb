Namespace EasyClock
    Partial Public Class UserClock
        Inherits System.Windows.Forms.Form
        Implements DPFP.Capture.EventHandler

    End Class
End Namespace
