' Loads a time-clock setup from an XML file by first validating the file against a schema held as
' resource text and then deserializing it with XmlSerializer into UserClockSetup. UserClockSetup
' holds two CodeDetail lists plus screen text, a default job code and a form height.
' HistoricalTimePunch builds one start or end punch from a data row. Match measures how well a
' start and an end punch pair up, and SetStart and SetEnd merge a matched partner's punch into the
' entry. TimeComparer and EmployeeComparer sort these entries by punch time or by name.
Imports System.Xml.Serialization
Imports System.Xml
Imports System.Xml.Schema
Imports System.DateTime
Imports System.CodeDom.Compiler
Imports System.ComponentModel
Imports Brinofen.POS.Common
Imports RENVATEC.Utilities
Imports System.Runtime.CompilerServices
Imports System.Text.Encoding

Namespace EasyClock
''' <summary>
''' XmlSerializer maps this class to a root element named after the class with no namespace. Child
''' elements are unqualified, so the file's elements carry no prefix.
''' </summary>
<GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute(AnonymousType:=True), _
 XmlRootAttribute([Namespace]:="", IsNullable:=false)> _
Public Class UserClockSetup

    Private jobCodesField() As CodeDetail
    
    Private dOECodesField() As CodeDetail
    
    ''' <summary>
    ''' The initializer and the DefaultValue on JobCodeDefault work together. When the element is
    ''' absent on read, the field keeps "&lt;None&gt;". When the value equals "&lt;None&gt;" on
    ''' write, XmlSerializer omits the element.
    ''' </summary>
    Private jobCodeDefaultField As String = "<None>"
    
    Private headerField As String
    
    Private loginHelpField As String
    
    Private jobHelpField As String
    
    Private userListHelpField As String
    
    Private historyHelpField As String
    
    Private userNameLabelField As String
    
    Private startShiftButtonLabelField As String
    
    Private endShiftButtonLabelField As String
    
    Private startBreakButtonLabelField As String
    
    Private endBreakButtonLabelField As String
    
    ''' <summary>
    ''' Same pairing as JobCodeDefault: a missing FormHeight element reads as 0, and 0 is not
    ''' written out.
    ''' </summary>
    Private formHeightField As Integer = 0
    
    ''' <summary>
    ''' Shared delegate passed to XmlDocument.Validate, so each validation problem is routed through
    ''' ValidationHandler.
    ''' </summary>
    Private Shared schemaValidation As System.Xml.Schema.ValidationEventHandler = AddressOf ValidationHandler
    
    Private Shared Sub ValidationHandler(ByVal sender As Object, ByVal e As ValidationEventArgs)
        ' Rethrows for every severity, warnings included, so the first problem ends validation and
        ' lands in the catch blocks of ValidateXml.
        Throw e.Exception
    End Sub
    
    Private Shared Function GetSchemaByResource(ByVal resourceString As String) As XmlSchema
        ' The schema text is encoded as ASCII, so any character outside that range becomes '?'
        ' before parsing.
        Dim schemaBytes() As Byte = ASCII.GetBytes(resourceString)
        Dim ms As New System.IO.MemoryStream(schemaBytes)
        ' With no handler passed, a malformed schema raises XmlSchemaException, which ValidateXml
        ' catches and logs.
        Return XmlSchema.Read(ms, Nothing)
    End Function
    
    Private Shared Function ValidateXml(ByVal xmlFileName As String, ByVal xmlSchemaFileResource As String) As Boolean
        Dim result As Boolean = True
        
        ' FileShare.None blocks other handles while validating. Opening errors such as a missing
        ' or locked file occur outside the Try, so they propagate to the outer catch in LoadSetup.
        Using fs As New IO.FileStream(xmlFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
            Try
                Dim userClockSetupXml As New XmlDocument
                userClockSetupXml.Load(fs)
                ' The schema is attached after Load, so Load checks only well-formedness, and
                ' Validate then checks the whole tree against the schema.
                userClockSetupXml.Schemas.Add(GetSchemaByResource(xmlSchemaFileResource))
                
                userClockSetupXml.Validate(schemaValidation)
            Catch XmlSchemaValidationException As XmlSchemaValidationException
                ' XmlSchemaValidationException derives from XmlSchemaException, so it must be
                ' caught first to get its own log message.
                LogEvent(EventLogEntryType.Error, "Xml Schema Validation Exception occurred for UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, XmlSchemaValidationException.ToString())
                result = False
            Catch XmlSchemaException As XmlSchemaException
                LogEvent(EventLogEntryType.Error, "Xml Schema Exception occurred for UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, XmlSchemaException.ToString())
                result = False
            Catch ex As Exception
                LogEvent(EventLogEntryType.Error, "Exception occurred while parsing UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, ex.ToString())
                result = False
            End Try
        End Using
        
        Return result
    End Function
    
    ''' <summary>
    ''' Returns Nothing rather than throwing when validation, opening or deserialization fails, and
    ''' each failure is logged. Callers must test the result before use.
    ''' </summary>
    Public Shared Function LoadSetup(ByVal xmlFileName As String) As UserClockSetup
        Dim retClockSetup As UserClockSetup = Nothing
        
        Try
            ' Validation runs first, so a file that breaks the schema never reaches the
            ' serializer.
            If Not ValidateXml(xmlFileName, My.Resources.UserClockSetup) Then
                Return Nothing
            End If
            
            ' A second stream is opened because the validation stream was read to the end and
            ' disposed.
            Using fs As New IO.FileStream(xmlFileName, IO.FileMode.Open, IO.FileAccess.Read, IO.FileShare.None)
                Try
                    Dim deSerializer As New XmlSerializer(GetType(UserClockSetup))
                    ' XmlSerializer reports content errors as InvalidOperationException, which the
                    ' general catch below logs.
                    retClockSetup = CType(deSerializer.Deserialize(fs), UserClockSetup)
                Catch XmlSchemaValidationException As XmlSchemaValidationException
                    LogEvent(EventLogEntryType.Error, "Xml Schema Validation Exception occurred for UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, XmlSchemaValidationException.ToString())
                    retClockSetup = Nothing
                Catch XmlSchemaException As XmlSchemaException
                    LogEvent(EventLogEntryType.Error, "Xml Schema Exception occurred for UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, XmlSchemaException.ToString())
                    retClockSetup = Nothing
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Exception occurred while parsing UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, ex.ToString())
                    retClockSetup = Nothing
                End Try
            End Using
        Catch ex As Exception
            ' Catches failures from either file open, including ones raised inside ValidateXml
            ' outside its own Try.
            LogEvent(EventLogEntryType.Error, "Exception occurred reading UserClockSetup XML file: [{0}]{1}{1}Exception:{2}", xmlFileName, vbCrLf, ex.ToString())
            retClockSetup = Nothing
        End Try
        
        Return retClockSetup
    End Function
    
    ''' <summary>
    ''' Each list entry is a CodeDetail element, and null items are rejected. If the whole list
    ''' element is absent, the property stays Nothing rather than an empty array.
    ''' </summary>
    <XmlArrayAttribute(Form:=XmlSchemaForm.Unqualified), XmlArrayItemAttribute("CodeDetail", IsNullable:=false)> _
    Public Property JobCodes() As CodeDetail()
        Get
            Return Me.jobCodesField
        End Get
        Set
            Me.jobCodesField = value
        End Set
    End Property
    
    <XmlArrayAttribute(Form:=XmlSchemaForm.Unqualified), XmlArrayItemAttribute("CodeDetail", IsNullable:=false)> _
    Public Property DOECodes() As CodeDetail()
        Get
            Return Me.dOECodesField
        End Get
        Set
            Me.dOECodesField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified), _
     System.ComponentModel.DefaultValueAttribute("<None>")> _
    Public Property JobCodeDefault() As String
        Get
            Return Me.jobCodeDefaultField
        End Get
        Set
            Me.jobCodeDefaultField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property Header() As String
        Get
            Return Me.headerField
        End Get
        Set
            Me.headerField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property LoginHelp() As String
        Get
            Return Me.loginHelpField
        End Get
        Set
            Me.loginHelpField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property JobHelp() As String
        Get
            Return Me.jobHelpField
        End Get
        Set
            Me.jobHelpField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property UserListHelp() As String
        Get
            Return Me.userListHelpField
        End Get
        Set
            Me.userListHelpField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property HistoryHelp() As String
        Get
            Return Me.historyHelpField
        End Get
        Set
            Me.historyHelpField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property UserNameLabel() As String
        Get
            Return Me.userNameLabelField
        End Get
        Set
            Me.userNameLabelField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property StartShiftButtonLabel() As String
        Get
            Return Me.startShiftButtonLabelField
        End Get
        Set
            Me.startShiftButtonLabelField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property EndShiftButtonLabel() As String
        Get
            Return Me.endShiftButtonLabelField
        End Get
        Set
            Me.endShiftButtonLabelField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property StartBreakButtonLabel() As String
        Get
            Return Me.startBreakButtonLabelField
        End Get
        Set
            Me.startBreakButtonLabelField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified)> _
    Public Property EndBreakButtonLabel() As String
        Get
            Return Me.endBreakButtonLabelField
        End Get
        Set
            Me.endBreakButtonLabelField = value
        End Set
    End Property
    
    <XmlElementAttribute(Form:=XmlSchemaForm.Unqualified), _
     System.ComponentModel.DefaultValueAttribute(0)> _
    Public Property FormHeight() As Integer
        Get
            Return Me.formHeightField
        End Get
        Set
            Me.formHeightField = value
        End Set
    End Property
End Class

''' <summary>
''' Also marked as a root type, but here it appears as the item type of the JobCodes and DOECodes
''' arrays.
''' </summary>
<GeneratedCodeAttribute("xsd", "4.0.30319.1"), _
 SerializableAttribute(), _
 DebuggerStepThroughAttribute(), _
 DesignerCategoryAttribute("code"), _
 XmlTypeAttribute(AnonymousType:=True), _
 XmlRootAttribute([Namespace]:="", IsNullable:=false)> _
Public Class CodeDetail
    
    Private codeField As String
    
    Private descriptionField As String
    
    ''' <summary>
    ''' Code and Description are read from attributes of each CodeDetail element, not from child
    ''' elements.
    ''' </summary>
    <XmlAttributeAttribute()> _
    Public Property Code() As String
        Get
            Return Me.codeField
        End Get
        Set
            Me.codeField = value
        End Set
    End Property
    
    <XmlAttributeAttribute()> _
    Public Property Description() As String
        Get
            Return Me.descriptionField
        End Get
        Set
            Me.descriptionField = value
        End Set
    End Property
    
    ''' <summary>
    ''' Controls that display items through ToString show the description, not the code. The result
    ''' is Nothing if the attribute was absent.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return descriptionField
    End Function
End Class

''' <summary>
''' Orders punches by time, using StartTime when set and otherwise EndTime. DateTime.MinValue means
''' the time is unset.
''' </summary>
Public Class TimeComparer
    Implements IComparer(Of HistoricalTimePunch)
    
    Public Function Compare(ByVal xPunch As HistoricalTimePunch, ByVal yPunch As HistoricalTimePunch) As Integer Implements IComparer(Of HistoricalTimePunch).Compare
        Dim diffDate As Integer
        
        ' The result is x minus y in seconds, so sorting is ascending. Example: x starts at
        ' 10:00:30 and y ends at 10:00:00, which gives 30, so x sorts after y. CInt throws
        ' OverflowException if the gap exceeds Int32 seconds, about 68 years.
        If xPunch.StartTime <> MinValue AndAlso yPunch.StartTime <> MinValue Then
            diffDate = CInt(DateDiff(DateInterval.Second, yPunch.StartTime, xPunch.StartTime))
        ElseIf xPunch.StartTime <> MinValue AndAlso yPunch.EndTime <> MinValue Then
            diffDate = CInt(DateDiff(DateInterval.Second, yPunch.EndTime, xPunch.StartTime))
        ElseIf xPunch.EndTime <> MinValue AndAlso yPunch.StartTime <> MinValue Then
            diffDate = CInt(DateDiff(DateInterval.Second, yPunch.StartTime, xPunch.EndTime))
        ElseIf xPunch.EndTime <> MinValue AndAlso yPunch.EndTime <> MinValue Then
            diffDate = CInt(DateDiff(DateInterval.Second, yPunch.EndTime, xPunch.EndTime))
        Else
            ' Reached when neither x nor y has a usable pair of times, for example when one side
            ' has neither time set. Such pairs compare as equal.
            diffDate = 0
        End If
        
        Return diffDate
    End Function
End Class

Public Class EmployeeComparer
    Implements IComparer(Of HistoricalTimePunch)
    
    Public Function Compare(ByVal xPunch As HistoricalTimePunch, ByVal yPunch As HistoricalTimePunch) As Integer Implements System.Collections.Generic.IComparer(Of HistoricalTimePunch).Compare
        ' Case-insensitive comparison of the display name, so "ann lee" and "Ann Lee" sort as
        ' equal.
        Return String.Compare(xPunch.Name, yPunch.Name, True)
    End Function
End Class

''' <summary>
''' One row of punch history. A row fills only the start or only the end punch, and Match with
''' SetStart or SetEnd can add the other side.
''' </summary>
Public Class HistoricalTimePunch
    Private Class TimePunch
        Private _time As DateTime
        ''' <summary>
        ''' Raw integer from the Synced column. It is kept as read and interpreted only when the
        ''' color is requested.
        ''' </summary>
        Private _synced As Integer
        
        Public ReadOnly Property [Synced]() As SyncStatus
            Get
                Try
                    Return CType(_synced, SyncStatus)
                Catch ex As Exception
                    Return SyncStatus.Error
                End Try
            End Get
        End Property
        
        Public ReadOnly Property Time() As DateTime
            Get
                Return _time
            End Get
        End Property
        
        Public Sub New(ByVal time As DateTime, ByVal synced As Integer)
            _time = time
            _synced = synced
        End Sub
    End Class
    
    ''' <summary>
    ''' Numeric values are compared directly against the raw Synced column value through the cast in
    ''' the Synced property.
    ''' </summary>
    Private Enum SyncStatus
        NotSynced = 0
        [Synced] = 1
        [Error] = 3
    End Enum
    
    Private _employeeID As Long
    Private _userName As String
    Private _firstName As String
    Private _lastName As String
    Private _jobCode As String
    Private _roleId As String
    
    Private _shiftStart As TimePunch
    Private _shiftEnd As TimePunch
    Private _shiftType As UserClock.ShiftType
    
    Public ReadOnly Property EmployeeID() As Long
        Get
            Return _employeeID
        End Get
    End Property
    
    Public ReadOnly Property Name() As String
        Get
            ' Trim removes the stray space when the first or last name is empty, and both empty
            ' gives an empty string.
            Return String.Format("{0} {1}", _firstName, _lastName).Trim
        End Get
    End Property
    
    Public ReadOnly Property JobCode() As String
        Get
            Return _jobCode
        End Get
    End Property
    
    Public ReadOnly Property RoleId() As String
        Get
            Return _roleId
        End Get
    End Property
    
    Public ReadOnly Property StartTime() As DateTime
        Get
            If _shiftStart Is Nothing Then
                ' MinValue stands for a missing punch, and TimeComparer relies on this.
                Return MinValue
            Else
                Return _shiftStart.Time
            End If
        End Get
    End Property
    
    Public ReadOnly Property EndTime() As DateTime
        Get
            If _shiftEnd Is Nothing Then
                Return MinValue
            Else
                Return _shiftEnd.Time
            End If
        End Get
    End Property
    
    Public ReadOnly Property StartStatus() As Color
        Get
            Return GetStatusColor(_shiftStart)
        End Get
    End Property
    
    Public ReadOnly Property EndStatus() As Color
        Get
            Return GetStatusColor(_shiftEnd)
        End Get
    End Property
    
    Public ReadOnly Property ShiftType() As UserClock.ShiftType
        Get
            Return _shiftType
        End Get
    End Property
    
    ''' <summary>
    ''' Nothing maps to Transparent, 1 to green and 0 to pink. Any other stored value, including
    ''' ones outside the enum, falls to yellow.
    ''' </summary>
    Private Function GetStatusColor(ByVal punch As TimePunch) As Color
        If punch Is Nothing Then
            Return Color.Transparent
        ElseIf punch.Synced = SyncStatus.Synced Then
            Return Color.LightGreen
        ElseIf punch.Synced = SyncStatus.NotSynced Then
            Return Color.LightPink
        Else
            Return Color.LightGoldenrodYellow
        End If
    End Function
    
    Public Sub New()
    End Sub
    
    ''' <summary>
    ''' PollDate becomes the start or the end punch depending on type. A type outside the six listed
    ''' leaves both punches Nothing, so Match always returns -1 for that entry.
    ''' </summary>
    Public Sub New(ByVal row As DataRow, ByVal type As UserClock.ShiftType)
        'Pull common data from one row
        _employeeID = MxDataUtility.LongValue(row("ClerkID"))
        _userName = MxDataUtility.StringValue(row("UserName"))
        _firstName = MxDataUtility.StringValue(row("FirstName"))
        _lastName = MxDataUtility.StringValue(row("LastName"))
        _jobCode = MxDataUtility.StringValue(row("PLUCode"))
        _roleId = MxDataUtility.StringValue(row("PLUCodeID"))
        _shiftType = type
        
        If type = UserClock.ShiftType.StartShift Or type = UserClock.ShiftType.StartBreak Or _
           type = UserClock.ShiftType.RestPauseStart Then
            _shiftStart = New TimePunch(MxDataUtility.DateTimeValue(row("PollDate")), MxDataUtility.IntegerValue(row("Synced")))
        ElseIf type = UserClock.ShiftType.EndShift Or type = UserClock.ShiftType.EndBreak Or _
               type = UserClock.ShiftType.RestPauseEnd Then
            _shiftEnd = New TimePunch(MxDataUtility.DateTimeValue(row("PollDate")), MxDataUtility.IntegerValue(row("Synced")))
        End If
    End Sub
    
    Public Sub SetStart(ByVal startPunch As HistoricalTimePunch)
        ' Takes the other entry's start punch reference, or Nothing if it has none. This entry's
        ' shift type and employee stay the same.
        _shiftStart = startPunch._shiftStart
    End Sub
    
    Public Sub SetEnd(ByVal endPunch As HistoricalTimePunch)
        _shiftEnd = endPunch._shiftEnd
    End Sub
    
    ''' <summary>
    ''' Returns -1 for no match. Otherwise it returns the non-negative gap in seconds between this
    ''' entry and the other one, where a smaller value means a closer pair.
    ''' </summary>
    Public Function Match(ByVal timePunch As HistoricalTimePunch) As Long
        If _employeeID <> timePunch._employeeID Then Return -1
        ' Each punch kind pairs only with its counterpart. A ShiftType not named in these six
        ' checks skips them and goes straight to the punch tests.
        If ShiftType = UserClock.ShiftType.StartShift And timePunch.ShiftType <> UserClock.ShiftType.EndShift Then Return -1
        If ShiftType = UserClock.ShiftType.EndShift And timePunch.ShiftType <> UserClock.ShiftType.StartShift Then Return -1
        If ShiftType = UserClock.ShiftType.StartBreak And timePunch.ShiftType <> UserClock.ShiftType.EndBreak Then Return -1
        If ShiftType = UserClock.ShiftType.EndBreak And timePunch.ShiftType <> UserClock.ShiftType.StartBreak Then Return -1
        If ShiftType = UserClock.ShiftType.RestPauseStart And timePunch.ShiftType <> UserClock.ShiftType.RestPauseEnd Then Return -1
        If ShiftType = UserClock.ShiftType.RestPauseEnd And timePunch.ShiftType <> UserClock.ShiftType.RestPauseStart Then Return -1
        
        ' An entry that already has both punches is complete and never matches again.
        If _shiftStart IsNot Nothing AndAlso _shiftEnd IsNot Nothing Then Return -1
        
        If _shiftStart IsNot Nothing Then
            If timePunch._shiftEnd Is Nothing Then Return -1
            ' The end must fall inclusively between the start and TimeClockLoginWindow hours after
            ' it. Example: a start at 08:00 with a 12-hour window accepts an end at 16:30 and
            ' returns 30600. With an 8-hour window, the result is -1.
            If timePunch._shiftEnd.Time < _shiftStart.Time OrElse timePunch._shiftEnd.Time > _shiftStart.Time.AddHours(LiveLinkConfiguration.TimeClockLoginWindow) Then Return -1
            ' An end equal to the start returns 0, which is still a match, distinct from -1.
            Return DateDiff(DateInterval.Second, _shiftStart.Time, timePunch._shiftEnd.Time)
        ElseIf _shiftEnd IsNot Nothing Then
            If timePunch._shiftStart Is Nothing Then Return -1
            ' Mirror case: the other entry's start must be no later than this end and no more than
            ' the window before it.
            If timePunch._shiftStart.Time > _shiftEnd.Time OrElse _shiftEnd.Time > timePunch._shiftStart.Time.AddHours(LiveLinkConfiguration.TimeClockLoginWindow) Then Return -1
            Return DateDiff(DateInterval.Second, timePunch._shiftStart.Time, _shiftEnd.Time)
        Else
            Return -1
        End If
    End Function
End Class
End Namespace
