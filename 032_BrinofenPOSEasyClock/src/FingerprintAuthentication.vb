''' <summary>
''' Identifies which enrolled user a fingerprint sample belongs to and returns that user's ID as a
''' Long. Every outcome other than a match returns 0. The no-match, too-similar and error results
''' also show a message box, while a Nothing result returns 0 silently.
''' </summary>
Public Class FingerprintAuthentication
    Public Shared Function Authenticate(identification As IdentificationWrapper, ByVal sample As DPFP.Sample) As Long
        Dim id = identification.Identify(sample)
        If Not id Is Nothing Then
            If id.Result = Enums.Identification_Result.NO_MATCH Then
                MessageBox.Show("No user exist with provided fingerprint - please make sure it is enrolled against a valid user.")

            ElseIf id.Result = Enums.Identification_Result.MATCH_FOUND Then
                Return CLng(id.matchedID)

            ElseIf id.Result = Enums.Identification_Result.TOO_SIMILAR Then
                MessageBox.Show("Could not uniquely identify user. Please try again.")
            ElseIf id.Result = Enums.Identification_Result.OTHER_ERROR Then
                MessageBox.Show("Error in fingerprint identification.")
            End If
        End If
        Return 0
    End Function
End Class
