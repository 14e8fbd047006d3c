Imports System.Drawing.Drawing2D
Imports System.Drawing.Imaging
Imports DPFP.Capture
Imports DPFP.Processing

''' <summary>
''' Captures fingerprint images and converts them into feature sets
''' </summary>
Public Class FingerprintReaderHelper

    ''' <summary>
    ''' The handler is assigned before capture starts, so samples reach it. A Nothing reader shows a
    ''' message instead of throwing.
    ''' </summary>
    Public Shared Sub StartCapture(reader As Capture, handler As DPFP.Capture.EventHandler)
        If Not reader Is Nothing Then
            reader.EventHandler = handler
            reader.StartCapture()
        Else
            MessageBox.Show("Can't initiate fingerprint capture operation!")
        End If
    End Sub

    ''' <summary>
    ''' A Nothing reader is ignored without any message.
    ''' </summary>
    Public Shared Sub StopCapture(reader As Capture)
        If Not reader Is Nothing Then
            reader.StopCapture()
        End If
    End Sub

    ''' <summary>
    ''' Convert sample to a Drawing.Bitmap object
    ''' </summary>
    ''' <param name="sample">sample to convert</param>
    ''' <param name="width">desired bitmap width</param>
    ''' <param name="height">desired bitmap height</param>
    ''' <returns>a System.Drawing.Bitmap image of the desired dimensions</returns>
    Public Shared Function ConvertSampleToBitmap(Sample As DPFP.Sample, width As Integer, height As Integer) As Bitmap
        Dim converter As New DPFP.Capture.SampleConversion()
        Dim bmp As Bitmap = Nothing
        ' bmp is filled through the output parameter.
        converter.ConvertToPicture(Sample, bmp)

        Using bmp
            Return ResizeImage(bmp, width, height)
        End Using
    End Function

    ''' <summary>
    ''' Stretches the whole source to exactly width x height without keeping the aspect ratio; for
    ''' example, 357x392 drawn into 100x100 is squashed. The caller owns the returned bitmap.
    ''' </summary>
    Public Shared Function ResizeImage(image As Image, width As Integer, height As Integer) As Bitmap
        Dim destRect = New Rectangle(0, 0, width, height)
        Dim destImage = New Bitmap(width, height)

        ' Carries the source DPI over to the resized image.
        destImage.SetResolution(image.HorizontalResolution, image.VerticalResolution)

        Using g = Graphics.FromImage(destImage)
            ' SourceCopy writes pixels directly instead of blending them with the blank
            ' destination.
            g.CompositingMode = CompositingMode.SourceCopy
            g.CompositingQuality = CompositingQuality.HighQuality
            g.InterpolationMode = InterpolationMode.HighQualityBicubic
            g.SmoothingMode = SmoothingMode.HighQuality
            g.PixelOffsetMode = PixelOffsetMode.HighQuality

            Using attributes = New ImageAttributes()
                ' Mirroring edge pixels during sampling keeps bicubic interpolation from pulling
                ' in a faint border around the image.
                attributes.SetWrapMode(WrapMode.TileFlipXY)
                g.DrawImage(image, destRect, 0, 0, image.Width, image.Height, GraphicsUnit.Pixel, attributes)
            End Using

        End Using

        Return destImage
    End Function

    ''' <summary>
    ''' Process the sample and create a feature set for the given purpose.
    ''' </summary>
    ''' <param name="sample">sample of the fingerprints</param>
    ''' <param name="purpose">purpose flag for fingerprint features</param>
    ''' <returns>the resulting feature set or nothing in case of failure</returns>
    Public Shared Function ExtractFeatures(sample As DPFP.Sample, purpose As DPFP.Processing.DataPurpose) As DPFP.FeatureSet
        ' Returns Nothing unless the extractor reports Good feedback, so callers must handle
        ' Nothing for poor scans.
        Dim extractor As New DPFP.Processing.FeatureExtraction()
        Dim feedback As CaptureFeedback = CaptureFeedback.None
        Dim features As New DPFP.FeatureSet()

        extractor.CreateFeatureSet(sample, purpose, feedback, features)

        If (feedback = CaptureFeedback.Good) Then
            Return features
        Else
            Return Nothing
        End If
    End Function

End Class
