' Models a small state machine. A State is identified only by its Id. A StateTransition links a
' from-state and a case-insensitive action name to a target state. StateEngine keeps a list of
' transitions in insertion order and answers which actions or states follow a given state. For an
' IStateEngineObject, PerformStateTransition replaces the current State when a matching transition
' has been registered through AddStateTransition.
Option Strict Off

''' <summary>
''' Represents a object state.
''' </summary>
Public Structure State
       Implements IComparable(Of State)

       Public Sub New(ByVal id As Short, ByVal description As String, ByVal colour As String)
           Me.Id = id
           Me.Description = description
           Me.Colour = colour
       End Sub

       ''' <summary>
       ''' Colour is set to String.Empty rather than left as Nothing, as the one-argument
       ''' constructor also does for Description.
       ''' </summary>
       Public Sub New(ByVal id As Short, ByVal description As String)
           Me.Id = id
           Me.Description = description
           Me.Colour = String.Empty
       End Sub

       Public Sub New(ByVal id As Short)
           Me.Id = id
           Me.Description = String.Empty
           Me.Colour = String.Empty
       End Sub

       ''' <summary>
       ''' Id is the only member that CompareTo, = and &lt;&gt; use, so Description and Colour never
       ''' affect equality or ordering.
       ''' </summary>
       Public Property Id As Short

       Public Property Description As String

       Public Property Colour As String

       Public Function CompareTo(ByVal other As State) As Integer Implements IComparable(Of State).CompareTo
           Return Me.Id.CompareTo(other.Id)
       End Function

       ''' <summary>
       ''' States with the same Id but different descriptions compare equal. For example, State(1,
       ''' "Open") = State(1, "Active") is True.
       ''' </summary>
       Public Shared Operator =(ByVal stateA As State, ByVal stateB As State) As Boolean
           Return stateA.Id = stateB.Id
       End Operator

       Public Shared Operator <>(ByVal stateA As State, ByVal stateB As State) As Boolean
           Return Not (stateA = stateB)
       End Operator
   End Structure

   ''' <summary>
   ''' Represents an object state machine.
   ''' </summary>
   Public Class StateEngine

       Public Sub New()
           _stateTransitionList = New List(Of StateTransition)
       End Sub

       ''' <summary>
       ''' Only the first transition for a given from-state and action is kept. List.Contains calls
       ''' StateTransition.Equals, which ignores ToState. For example, adding (1, "close", 2) and
       ''' then (1, "CLOSE", 3) leaves only the transition to 2.
       ''' </summary>
       Public Sub AddStateTransition(ByVal fromState As State, ByVal actionName As String, ByVal toState As State)

           Dim stateTransition As StateTransition = New StateTransition(fromState, actionName, toState)
           If Not _stateTransitionList.Contains(stateTransition) Then

               _stateTransitionList.Add(New StateTransition(fromState, actionName, toState))
           End If
       End Sub

       Public Function ContainsStateTransition(ByVal fromState As State, ByVal actionName As String) As Boolean

           Return IsKnownStateTransition(fromState, actionName)
       End Function

       ''' <summary>
       ''' This reports the target state without changing obj. If no transition matches, it returns
       ''' a default State with Id 0. Use ContainsStateTransition to tell that case apart from a
       ''' real target whose Id is 0.
       ''' </summary>
       Public Function PeekStateTransition(ByVal obj As IStateEngineObject, ByVal actionName As String) As State
           Dim returnState As State = Nothing

           If IsKnownStateTransition(obj.State, actionName) Then
               returnState = GetNextState(obj.State, actionName)
           End If

           Return returnState
       End Function

       ''' <summary>
       ''' This assigns obj.State only when a transition matches, and otherwise leaves obj
       ''' unchanged. For example, with (Id 1, "Close", Id 2) registered and obj at Id 1, an action
       ''' of "CLOSE" moves obj to Id 2 and returns that state.
       ''' </summary>
       Public Function PerformStateTransition(ByVal obj As IStateEngineObject, ByVal actionName As String) As State

           Dim newState As State = Nothing

           If IsKnownStateTransition(obj.State, actionName) Then
               newState = GetNextState(obj.State, actionName)
               obj.state = newState
           End If

           Return newState
       End Function

       Public Function Count() As Integer

           Return _stateTransitionlist.Count
       End Function

       ''' <summary>
       ''' The action names come back in registration order, with their original casing, for every
       ''' transition whose FromState Id equals the object's current Id.
       ''' </summary>
       Public Function GetNextActionList(ByVal obj As IStateEngineObject) As List(Of String)

           Dim actionNameList As List(Of String) = New List(Of String)
           Dim fromState As State = obj.State

           For Each stateTransition As StateTransition In _stateTransitionList
               If fromState = stateTransition.FromState Then
                   actionNameList.Add(stateTransition.ActionName)
               End If
           Next

           Return actionNameList
       End Function

       ''' <summary>
       ''' This returns the action of the first registered transition from fromState to toState. The
       ''' empty-string check stops later matches from overwriting it. If nothing matches, the
       ''' result is String.Empty.
       ''' </summary>
       Public Function GetAction(ByVal fromState As State, ByVal toState As State) As String

           Dim actionName As String = String.Empty

           For Each stateTransition As StateTransition In _stateTransitionList
               If fromState = stateTransition.FromState AndAlso toState = stateTransition.ToState AndAlso actionName = String.Empty Then
                   actionName = stateTransition.ActionName
               End If
           Next

           Return actionName
       End Function

       ''' <summary>
       ''' AddStateTransition lets at most one stored transition match a from-state and action, so
       ''' this returns that target. If none matches, it returns a default State.
       ''' </summary>
       Public Function GetNextState(ByVal fromState As State, ByVal actionName As String) As State
           Dim nextState As State = Nothing
           ' ToState is left as Nothing because the = operator on StateTransition compares only
           ' FromState and ActionName.
           Dim stateTransition As StateTransition = New StateTransition(fromState,
                                                                        actionName,
                                                                        Nothing)

           For Each currentStateTransition As StateTransition In _stateTransitionList
               If stateTransition = currentStateTransition Then
                   nextState = currentStateTransition.ToState
               End If
           Next

           Return nextState
       End Function

       ''' <summary>
       ''' Each target is listed once per transition, so two actions leading to the same state
       ''' produce a repeated entry.
       ''' </summary>
       Public Function GetNextStateList(ByVal obj As IStateEngineObject) As List(Of State)
           Dim stateList As List(Of State) = New List(Of State)
           Dim fromState As State = obj.State

           For Each stateTransition As StateTransition In _stateTransitionList
               If fromState = stateTransition.FromState Then
                   stateList.Add(stateTransition.ToState)
               End If
           Next

           Return stateList
       End Function

       Private Function IsKnownStateTransition(ByVal fromState As State, ByVal actionName As String) As Boolean
           Dim knownStateTransition As Boolean = False
           ' This probe matches stored transitions on from-state Id and the lower-cased action
           ' name.
           Dim stateTransition As StateTransition = New StateTransition(fromState, actionName, Nothing)

           For Each currentStateTransition As StateTransition In _stateTransitionList
               If stateTransition = currentStateTransition Then
                   knownStateTransition = True
               End If
           Next

           Return knownStateTransition
       End Function

       ''' <summary>
       ''' The constructor replaces this with an empty list, and every public method reads it.
       ''' </summary>
       Private _stateTransitionList As List(Of StateTransition) = Nothing
   End Class

   ''' <summary>
   ''' Transitions act as keys for StateEngine's list. Their equality ignores ToState, so two
   ''' transitions differing only in target count as the same.
   ''' </summary>
   Public Class StateTransition
       Public Property FromState As State

       Public Property ActionName As String

       Public Property ToState As State

       Public Sub New(ByVal fromState As State, ByVal actionName As String, ByVal toState As State)

           Me.FromState = fromState
           Me.ActionName = actionName
           Me.ToState = toState
       End Sub

       Public Shared Operator =(ByVal stateA As StateTransition, ByVal stateB As StateTransition) As Boolean

           ' Action names are lower-cased on both sides, so "Close" and "close" match. Both names
           ' must be non-Nothing, since ToLower is called on each.
           Return stateA.FromState = stateB.FromState AndAlso stateA.ActionName.ToLower = stateB.ActionName.ToLower
       End Operator

       Public Shared Operator <>(ByVal stateA As StateTransition, ByVal stateB As StateTransition) As Boolean

           Return Not stateA = stateB
       End Operator

       ''' <summary>
       ''' Equals delegates to the = operator, so List.Contains and similar lookups use the same
       ''' from-state and action rule. Any object that is not a StateTransition is unequal.
       ''' </summary>
       Public Overrides Function Equals(ByVal obj As Object) As Boolean

           Dim equal As Boolean = False

           If TypeOf obj Is StateTransition Then
               equal = (Me = CType(obj, StateTransition))
           End If

           Return equal
       End Function
   End Class
