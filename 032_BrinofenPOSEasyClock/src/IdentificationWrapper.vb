' Keeps users' fingerprint templates in memory and identifies a captured sample by verifying it
' against each template in turn. The constructor loads only users with a non-empty fingerprint.
' AddUser and RemoveUser keep the list in step with enrolments and deletions.
Imports DPFP.Verification
Imports DPFP.Capture

Public Class IdentificationWrapper
    Private ReadOnly _userList As List(Of BiometricUser)
    Private ReadOnly _verifier As Verification
    
    Public Sub New(users As List(Of BusinessObjects.BusinessUser))
        _userList = New List(Of BiometricUser)
        _verifier = New Verification

        For Each user In users.Where(Function(x) Not String.IsNullOrEmpty(x.Fingerprint))
            _userList.Add(New BiometricUser(user))
        Next
    End Sub

    Public Function AddUser(user As BiometricUser) As Boolean
        ' don't add twice if it's already in the list
        If Not _userList.Any(Function(x) x.UserId = user.UserId) Then
            _userList.Add(user)
        End If

        Return True
    End Function

    Public Sub RemoveUser(userID As String)
        ' SingleOrDefault throws if two entries share the id, and CLng throws on a non-numeric
        ' string. AddUser skips ids already present, but the constructor does not check for
        ' duplicates.
        Dim user = _userList.SingleOrDefault(Function(x) x.UserId = CLng(userID))

        If Not IsNothing(user) Then
            _userList.Remove(user)
        End If

    End Sub

    Public Function Identify(sample As DPFP.Sample) As BiometricItem
        Dim identificationResult As New BiometricItem
        Dim _features As DPFP.FeatureSet
        _features = FingerprintReaderHelper.ExtractFeatures(sample, DPFP.Processing.DataPurpose.Verification)
        ' A sample whose extraction feedback is not Good returns Result 0 with no matchedID.
        If _features Is Nothing Then Return identificationResult

        ' The first verified template wins and the loop stops there. An empty list also leaves
        ' Result at 0.
        For Each user As BiometricUser In _userList
            Dim result As New Verification.Result()
            _verifier.Verify(_features, user.Fingerprint, result)
 
            If result.Verified Then
                identificationResult.matchedID = user.UserId
                identificationResult.Result = 1
                Exit For
            Else
                identificationResult.Result = 0
            End If
            
        Next

        Return identificationResult

    End Function

    Public Class BiometricItem
        Public incomingPress As DPFP.Template
        Public matchedID As String
        Public Result As Integer = 0
    End Class



End Class
