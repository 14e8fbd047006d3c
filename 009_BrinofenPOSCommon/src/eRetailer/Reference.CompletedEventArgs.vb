' Carries the outcome of each asynchronous call made by a web-service client in the eRetailer
' namespace, one completion class per remote operation. Whoever finishes a call builds an instance
' with the returned object array, any error, the cancel flag and the caller's state token, and
' hands it to the completion handler. The error, cancel flag and token go to the
' AsyncCompletedEventArgs base; the array stays in a private field. Reading Result first asks the
' base to throw if the call failed or was cancelled, and only then converts element 0 of the array
' to the type that operation returns.
Option Strict Off
Option Explicit On

Imports System
Imports System.ComponentModel
Imports System.Data
Imports System.Diagnostics
Imports System.Web.Services
Imports System.Web.Services.Protocols
Imports System.Xml.Serialization

Namespace eRetailer
    
    ''' <summary>
    ''' DebuggerStepThrough makes the debugger step over these members instead of into them, and
    ''' DesignerCategory "code" makes Visual Studio open the class as code rather than in a
    ''' designer. The same three attributes sit on every class below.
    ''' </summary>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_LoyaltyDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the array that the finished call returned, and only element 0 is ever read. The
        ''' reference is kept as passed, so later changes the caller makes to that array show up in
        ''' Result.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend, so only code in this assembly can build one of these; handlers receive it rather
        ''' than create it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands the error, cancel flag and state token to the base first, which makes Error,
            ' Cancelled and UserState available before the results are stored.
            MyBase.New(exception, cancelled, userState)
            ' No check on the array: Nothing, or an empty array, is stored as given and fails only
            ' later, when Result reads element 0.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws a TargetInvocationException wrapping Error when the call failed,
                ' otherwise an InvalidOperationException when it was cancelled; Error is checked
                ' first, so a call that both failed and was cancelled reports the error.
                Me.RaiseExceptionIfNecessary
                ' With Option Strict Off, CType from Object to Integer goes through the Visual
                ' Basic conversion rules: boxed 7 gives 7, the string "12" gives 12, and Nothing
                ' gives 0 rather than throwing. A results array of Nothing throws
                ' NullReferenceException; an empty one throws IndexOutOfRangeException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_LoyaltyPointsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Same single-slot layout: the operation's return value sits at index 0 of this array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only callable inside this assembly; the four arguments arrive together when the call
        ''' completes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base keeps the state token so a handler can tell which of several outstanding
            ' calls this completion belongs to.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference itself, not a copy of its contents.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Runs on every read of Result; nothing is cached, so each read rechecks the error
                ' and cancel state.
                Me.RaiseExceptionIfNecessary
                ' A boxed Double 2.5 would come back as 2, because the Visual Basic conversion
                ' rounds half to even; a value outside the Integer range throws OverflowException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_AwakeCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 of this array is the only part Result looks at; any further elements are
        ''' ignored.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed once per completed call and never changed afterwards, since no member writes
        ''' the fields again.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing the exception through the base is what lets Result throw it later instead of
            ' returning a value.
            MyBase.New(exception, cancelled, userState)
            ' Stored before any read can happen, so Result never sees an unset field unless
            ' Nothing was passed in.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Reading Result on a failed call never reaches the cast below; check Error or
                ' Cancelled first to avoid the exception.
                Me.RaiseExceptionIfNecessary
                ' A boxed Integer unboxes directly; Nothing converts to 0, so a missing value
                ' cannot be told apart from a real 0 here.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_QuestUpdatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Holds the call's return; for this operation element 0 is expected to be an array of
        ''' QuestUpdate.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The cancelled flag passed here decides whether Result throws InvalidOperationException.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Error, Cancelled and UserState all come from this base call; this class adds no
            ' state of its own beyond the array.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference as given, with no length check.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As QuestUpdate()
            Get
                ' The error and cancel check comes before the array is touched, so a failed call
                ' throws even when the array is Nothing.
                Me.RaiseExceptionIfNecessary
                ' A reference cast: Nothing stays Nothing, an array of QuestUpdate, or of a type
                ' derived from it, passes through, and any other type throws InvalidCastException.
                ' The returned array is the same object held in the results array, so changes to
                ' it are shared.
                Return CType(Me.results(0),QuestUpdate())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_QuestUpdatesByTitleCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold an array of QuestUpdate, as for the previous class.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly, once the call has finished.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base keeps the exception so that RaiseExceptionIfNecessary can rethrow it
            ' wrapped.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As QuestUpdate()
            Get
                ' A cancelled call with no error raises InvalidOperationException here.
                Me.RaiseExceptionIfNecessary
                ' An empty QuestUpdate array is returned as an empty array, not as Nothing;
                ' Nothing is returned only when element 0 itself is Nothing.
                Return CType(Me.results(0),QuestUpdate())
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RequestLeaseCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The userState argument is handed back to the handler unchanged through UserState.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base constructor records the three completion facts this class relies on.
            MyBase.New(exception, cancelled, userState)
            ' No copy is made of the array, so the caller must not reuse it for another call's
            ' results.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' With an error present, the thrown exception's InnerException is that error, so
                ' handlers unwrap it to see the original fault.
                Me.RaiseExceptionIfNecessary
                ' A reference cast to LiveLinkResponse: Nothing passes as Nothing, and an object
                ' of an unrelated type throws InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendElectronicOrderCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a boxed Boolean.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend access keeps construction inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passing cancelled as True makes every read of Result throw, whatever the array
            ' holds.
            MyBase.New(exception, cancelled, userState)
            ' The array is kept exactly as passed, even when it is Nothing.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' Error is checked before Cancelled, so the wrapped error wins when both are set.
                Me.RaiseExceptionIfNecessary
                ' The Visual Basic conversion turns Nothing into False, any nonzero number into
                ' True, zero into False, and the string "True" into True, so a missing value reads
                ' as False.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_POSData2CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per completion; the four arguments map one to one onto what handlers can
        ''' read.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base takes over the error, cancel flag and state token.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws instead of returning when the call failed or was cancelled.
                Me.RaiseExceptionIfNecessary
                ' Returns the same LiveLinkResponse object held in the array; it is not copied.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_POSData21CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Result reads only element 0 of this array.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only this assembly can construct it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base call must come first in a Visual Basic constructor, before this class
            ' stores anything.
            MyBase.New(exception, cancelled, userState)
            ' Shares the caller's array rather than copying it.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Guards the cast below: no value is handed out for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Nothing comes back as Nothing; a wrong type throws InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetrieveMessageCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' The exception argument is Nothing for a call that succeeded.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores the error, cancel flag and state token in the base.
            MyBase.New(exception, cancelled, userState)
            ' No validation of the array happens here.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' For a successful call this returns without doing anything and the cast runs.
                Me.RaiseExceptionIfNecessary
                ' A reference cast, with no Visual Basic value conversion involved.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetrieveMessage1CompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Only element 0 of this array is read.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed inside this assembly when the call completes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' UserState later returns the same userState object passed in here.
            MyBase.New(exception, cancelled, userState)
            ' An empty array is accepted here and fails only when Result is read.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Re-run on each read, so a handler may read Result several times with the same
                ' outcome.
                Me.RaiseExceptionIfNecessary
                ' Returns the LiveLinkResponse at index 0, or Nothing if that slot is empty.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Get_POSConfigurationDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a System.Data.DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor; handlers only read these objects.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base holds the completion state checked before Result hands out the DataSet.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference, and through it the DataSet, without cloning anything.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' A failed call throws before the DataSet is reached.
                Me.RaiseExceptionIfNecessary
                ' Returns the DataSet object itself, not a copy, so changes a handler makes to its
                ' tables show up for anyone else holding it. Nothing passes through as Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ClearPendingUpdatesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a boxed Boolean.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only from inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the completion facts to the base first.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array as given.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' A cancelled call throws InvalidOperationException here rather than returning
                ' False.
                Me.RaiseExceptionIfNecessary
                ' Converted by the Visual Basic rules, so Nothing gives False and a nonzero number
                ' gives True.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class DataToBeDeletedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a boxed Integer.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed within this assembly only.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base records the error, cancel flag and state token.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Must pass before any value is returned.
                Me.RaiseExceptionIfNecessary
                ' Nothing becomes 0, and a numeric string such as "3" becomes 3; text that is not
                ' a number throws InvalidCastException.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Send_POSConfigReceivedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a boxed Integer.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, called once per completed call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base handles the error and cancel state; this class handles only the result.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array without copying it.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Integer
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Same Integer conversion as the other Integer results here: a missing value reads
                ' as 0.
                Return CType(Me.results(0),Integer)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Label_GetDepartmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only code in this assembly can create it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first, array second.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Guards against reading a DataSet from a call that failed.
                Me.RaiseExceptionIfNecessary
                ' Reference cast: a DataSet comes back as is, Nothing stays Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Label_GetStoreDepartmentsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base stores the three completion values.
            MyBase.New(exception, cancelled, userState)
            ' The array is shared with the caller.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Throws before the cast for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns the shared DataSet at index 0.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Label_GetItemsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Hands the completion state to the base.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Checks error, then cancellation.
                Me.RaiseExceptionIfNecessary
                ' An object that is not a DataSet throws InvalidCastException.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class Label_GetItemsLabelCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a DataSet.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only this assembly builds instances.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor first, as the language requires.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array without checks.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As System.Data.DataSet
            Get
                ' Result never returns for a failed call.
                Me.RaiseExceptionIfNecessary
                ' Returns the DataSet at index 0, possibly Nothing.
                Return CType(Me.results(0),System.Data.DataSet)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PingCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to hold a boxed Boolean.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built when the call completes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The error given here is what Result will rethrow, wrapped.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As Boolean
            Get
                ' If the call raised an error, reading Result throws instead of giving False, so
                ' callers cannot mistake a failure for a False reply.
                Me.RaiseExceptionIfNecessary
                ' Nothing and 0 both give False under the Visual Basic conversion.
                Return CType(Me.results(0),Boolean)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class PingEnhancedCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be an EnhancedPingResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor, like the others here.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base keeps the completion state.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As EnhancedPingResponse
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Unlike the Boolean result above, this cast returns the EnhancedPingResponse
                ' object, or Nothing; any other type throws InvalidCastException.
                Return CType(Me.results(0),EnhancedPingResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ListStoresCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Error and cancellation are checked here.
                Me.RaiseExceptionIfNecessary
                ' Returns the LiveLinkResponse at index 0.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetStoreCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Records the completion state in the base.
            MyBase.New(exception, cancelled, userState)
            ' Array stored by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws before the cast when needed.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing passes through.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUsersCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per finished call.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' The base holds Error, Cancelled and UserState.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checks the completion state on each read.
                Me.RaiseExceptionIfNecessary
                ' Returns the shared LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetUserWithJobsAndRolesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Only this assembly may construct it.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor call.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Wrong types throw InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetJobsAndRolesCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the completion state on.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checked before the value is read.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetProductionInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed within the assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Array by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws on error or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Nothing stays Nothing.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class RetrieveFileCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Completion state goes to the base.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checks error before cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns the object at index 0.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOfflineCashupSettingsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built when the call ends.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws for a failed call.
                Me.RaiseExceptionIfNecessary
                ' Reference cast to LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOfflineCashupInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores the completion state in the base.
            MyBase.New(exception, cancelled, userState)
            ' Array kept as passed.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns the shared response object.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetOfflineCashupInfoByIDCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed inside this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checked on every read.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing is returned as Nothing.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateTimeBanditCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes error, cancel flag and token to the base.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws before the cast when needed.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class ValidateTimePunchCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built once per completion.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checks error, then cancellation.
                Me.RaiseExceptionIfNecessary
                ' Wrong type throws InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AttemptTimePunchOverrideCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Returns the shared LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class AttemptTimePunchOverrideZkServerCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed in this assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores the completion state in the base.
            MyBase.New(exception, cancelled, userState)
            ' Array by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checked on each read.
                Me.RaiseExceptionIfNecessary
                ' Reference cast; Nothing passes.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SendOfflineCashupInfoCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor call.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws on error or cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveTrafficDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built when the call finishes.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws before the cast when needed.
                Me.RaiseExceptionIfNecessary
                ' Reference cast to LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class SaveFutureOrdersDataCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Passes the completion state on.
            MyBase.New(exception, cancelled, userState)
            ' Stores the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checks error, then cancellation.
                Me.RaiseExceptionIfNecessary
                ' Returns the shared response, or Nothing.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class UpdateUserFingerprintCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Constructed within the assembly.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base constructor.
            MyBase.New(exception, cancelled, userState)
            ' Array by reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws for a failed or cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Wrong type throws InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetiPOSProductsCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Friend constructor.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Base first.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the array.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Checked on every read.
                Me.RaiseExceptionIfNecessary
                ' Returns element 0 as a LiveLinkResponse.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
    '''<remarks/>
    <System.CodeDom.Compiler.GeneratedCodeAttribute("System.Web.Services", "4.8.4084.0"),  _
     System.Diagnostics.DebuggerStepThroughAttribute(),  _
     System.ComponentModel.DesignerCategoryAttribute("code")>  _
    Public Class GetiPOSStaffCompletedEventArgs
        Inherits System.ComponentModel.AsyncCompletedEventArgs
        
        ''' <summary>
        ''' Element 0 is expected to be a LiveLinkResponse; this is the last of the completion
        ''' classes.
        ''' </summary>
        Private results() As Object
        
        ''' <summary>
        ''' Built only inside this assembly, like every class in this file.
        ''' </summary>
        Friend Sub New(ByVal results() As Object, ByVal exception As System.Exception, ByVal cancelled As Boolean, ByVal userState As Object)
            ' Stores the error, cancel flag and state token in the base.
            MyBase.New(exception, cancelled, userState)
            ' Keeps the caller's array reference.
            Me.results = results
        End Sub
        
        '''<remarks/>
        Public ReadOnly Property Result() As LiveLinkResponse
            Get
                ' Throws the wrapped error, or InvalidOperationException for a cancelled call.
                Me.RaiseExceptionIfNecessary
                ' Reference cast: Nothing passes through, an unrelated type throws
                ' InvalidCastException.
                Return CType(Me.results(0),LiveLinkResponse)
            End Get
        End Property
    End Class
    
End Namespace
