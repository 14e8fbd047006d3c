' Stand-in for the DigitalPersona One Touch fingerprint SDK (DPFP.*; a device, not served). A plain reader:
' it finds no finger, so Capture raises no events and log-in runs by keyboard. The data types carry their
' bytes: a feature set is the bytes of its sample, a template the bytes it was built or read from, and a
' verification matches when the two are equal. Only the members the project calls are here.
Imports System.Drawing
Imports System.IO

Namespace DPFP

    Public Class Sample
        Public Property Bytes As Byte() = New Byte() {}
    End Class

    Public Class FeatureSet
        Public Property Bytes As Byte() = New Byte() {}
    End Class

    Public Class Template
        Private _bytes As Byte() = New Byte() {}

        Public Sub New()
        End Sub

        Public Sub New(stream As Stream)
            Using copy As New MemoryStream()
                stream.CopyTo(copy)
                _bytes = copy.ToArray()
            End Using
        End Sub

        Friend Sub New(bytes As Byte())
            _bytes = bytes
        End Sub

        Friend ReadOnly Property Bytes As Byte()
            Get
                Return _bytes
            End Get
        End Property

        Public ReadOnly Property Size As Integer
            Get
                Return _bytes.Length
            End Get
        End Property

        Public Sub Serialize(ByRef bytes As Byte())
            If bytes Is Nothing OrElse bytes.Length < _bytes.Length Then ReDim bytes(_bytes.Length - 1)
            Array.Copy(_bytes, bytes, _bytes.Length)
        End Sub
    End Class

End Namespace

Namespace DPFP.Capture

    Public Enum CaptureFeedback
        None
        Good
        Poor
    End Enum

    Public Interface EventHandler
        Sub OnComplete(capture As Object, readerSerialNumber As String, sample As DPFP.Sample)
        Sub OnFingerGone(capture As Object, readerSerialNumber As String)
        Sub OnFingerTouch(capture As Object, readerSerialNumber As String)
        Sub OnReaderConnect(capture As Object, readerSerialNumber As String)
        Sub OnReaderDisconnect(capture As Object, readerSerialNumber As String)
        Sub OnSampleQuality(capture As Object, readerSerialNumber As String, captureFeedback As CaptureFeedback)
    End Interface

    ''' <summary>The reader: no finger is ever placed on it.</summary>
    Public Class Capture
        Public Property EventHandler As EventHandler

        Public Sub StartCapture()
        End Sub

        Public Sub StopCapture()
        End Sub
    End Class

    Public Class SampleConversion
        ''' <summary>The picture of a sample: a blank image of the reader's size.</summary>
        Public Sub ConvertToPicture(sample As DPFP.Sample, ByRef picture As Bitmap)
            picture = New Bitmap(357, 392)
        End Sub
    End Class

End Namespace

Namespace DPFP.Processing

    Public Enum DataPurpose
        Unknown
        Enrollment
        Verification
    End Enum

    Public Class FeatureExtraction
        Public Sub CreateFeatureSet(sample As DPFP.Sample, purpose As DataPurpose, ByRef feedback As DPFP.Capture.CaptureFeedback, ByRef features As DPFP.FeatureSet)
            features.Bytes = sample.Bytes
            feedback = If(sample.Bytes.Length > 0, DPFP.Capture.CaptureFeedback.Good, DPFP.Capture.CaptureFeedback.Poor)
        End Sub
    End Class

    ''' <summary>Builds a template once four feature sets of the same finger have been added.</summary>
    Public Class Enrollment
        Public Enum Status
            Unknown
            Insufficient
            Failed
            Ready
        End Enum

        Private _features As New List(Of Byte())

        Public Sub AddFeatures(features As DPFP.FeatureSet)
            _features.Add(features.Bytes)
        End Sub

        Public ReadOnly Property TemplateStatus As Status
            Get
                If _features.Count < 4 Then Return Status.Insufficient
                Return If(_features.TrueForAll(Function(f) f.SequenceEqual(_features(0))), Status.Ready, Status.Failed)
            End Get
        End Property

        Public ReadOnly Property Template As DPFP.Template
            Get
                Return If(TemplateStatus = Status.Ready, New DPFP.Template(_features(0)), Nothing)
            End Get
        End Property

        Public Sub Clear()
            _features.Clear()
        End Sub
    End Class

End Namespace

Namespace DPFP.Verification

    Public Class Verification
        Public Class Result
            Public Property Verified As Boolean
        End Class

        Public Sub Verify(features As DPFP.FeatureSet, template As DPFP.Template, result As Result)
            result.Verified = features IsNot Nothing AndAlso template IsNot Nothing AndAlso
                              features.Bytes.Length > 0 AndAlso features.Bytes.SequenceEqual(template.Bytes)
        End Sub
    End Class

End Namespace
