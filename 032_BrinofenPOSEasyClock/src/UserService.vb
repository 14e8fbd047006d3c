' Saves a user's encrypted fingerprint in three places, in order: the local user record, an
' ExtendedPOSData row whose POSData field holds the fingerprint as JSON, and, when an
' identification object is passed, that object's set of users.
Imports RENVATEC.Utilities
Imports Brinofen.BusinessObjects
Imports Brinofen.BusinessObjects.LiveLink.Custom
Imports Brinofen.Services.LiveLink
Imports Brinofen.BusinessObjects.LiveLink
Imports Newtonsoft.Json


Public Class UserService

    Public Shared Sub SaveUserDetails(ByVal entityId As Long, user As BusinessUser, encryptedFingerprint As String, ByVal identification As IdentificationWrapper)
        Services.LiveLink.LocalUserService.UpdateLocalUserFingerprint(user.UserID, encryptedFingerprint)


        Dim userFingerprint As New UserFingerprint
        userFingerprint.EntityId = CInt(entityId)
        userFingerprint.UserId = user.UserID
        userFingerprint.Fingerprint = encryptedFingerprint

        Dim extPosData As New ExtendedPOSData
        extPosData.ActionTypeId = 2
        extPosData.EntityId = CInt(entityId)
        extPosData.POSTransactionId = 0
        extPosData.BusinessDay = Date.Today
        extPosData.TransactionDate = Date.Now
        extPosData.DateAdded = Date.Now
        ' The entity ID, user ID and fingerprint are serialized together, so one text field
        ' carries all three.
        extPosData.POSData = JsonConvert.SerializeObject(userFingerprint)

        Services.LiveLink.ExtendedPOSDataService.InsertExtendedPOSData(extPosData, Nothing)

        'update DPFP object with added user
        If Not IsNothing(identification) Then
            ' Any existing entry for this user ID is removed first, so re-enrolling a user
            ' replaces their earlier entry.
            identification.RemoveUser(CStr(user.UserID))
            ' A failure is shown in a message box and not rethrown, so the fingerprint stays saved
            ' in both stores even if the user was not added here.
            Try
                identification.AddUser(New BiometricUser(user))
            Catch ex As Exception
                MessageBox.Show(String.Format("New BiometricUser Failed - exception: {0}", ex.ToString), Nothing)
            End Try
        End If
    End Sub

End Class
