Imports System.IO
Imports System.Reflection
Imports Brinofen.POS.Common.Interfaces

Namespace Composite

    ''' <summary>
    ''' The POS imports the core runs as one (the POS_Common import types).
    ''' </summary>
    Public Interface ICompositePOS
        Sub SetupDatabase()
        Sub ProcessData(ByVal entityId As Integer)
        Sub PurgeOldData(ByVal daysBeforeObsolete As Integer)
    End Interface

    ''' <summary>
    ''' Holds one of each POS import the program ships: every class beside the program that
    ''' implements IPosCommon and has a public constructor without parameters. Only those whose
    ''' gateway is enabled are set up, purged and run; ProcessData runs one once its PollInterval
    ''' (minutes) has passed since its LastPollDate. Their status events come out of this
    ''' object. An import that cannot be created is logged and left out.
    ''' </summary>
    Public Class CompositePOS
        Implements ICompositePOS, IPosCommon

        Private ReadOnly _members As New List(Of IPosCommon)
        Private _lastPollDate As DateTime

        Public Sub New()
            For Each posType As Type In FindPosTypes()
                Try
                    Dim member As IPosCommon = CType(Activator.CreateInstance(posType), IPosCommon)
                    AddHandler member.StatusChangedEvent, Sub(sender, e) RaiseEvent StatusChangedEvent(sender, e)
                    AddHandler member.ResetTimerPollElapsedEvent, Sub(sender, e) RaiseEvent ResetTimerPollElapsedEvent(sender, e)
                    _members.Add(member)
                Catch ex As Exception
                    LogEvent(EventLogEntryType.Error, "Unable to create the POS import {0}. Exception: {1}", posType.FullName, ex)
                End Try
            Next
        End Sub

        Private Shared Function FindPosTypes() As List(Of Type)
            Dim thisAssembly As String = GetType(IPosCommon).Assembly.GetName().Name
            Dim types As New List(Of Type)
            For Each file As String In Directory.GetFiles(AppDomain.CurrentDomain.BaseDirectory, "*.dll")
                Try
                    Dim candidate As Assembly = Assembly.LoadFrom(file)
                    If Not candidate.GetReferencedAssemblies().Any(Function(name) name.Name = thisAssembly) Then Continue For
                    types.AddRange(candidate.GetTypes().Where(Function(t) t.IsClass AndAlso Not t.IsAbstract AndAlso GetType(IPosCommon).IsAssignableFrom(t) AndAlso t.GetConstructor(Type.EmptyTypes) IsNot Nothing))
                Catch ex As Exception
                    ' Not an assembly of this program (or one whose references are missing).
                End Try
            Next
            Return types.OrderBy(Function(t) t.FullName).ToList()
        End Function

        Public Sub SetupDatabase() Implements ICompositePOS.SetupDatabase, IPosCommon.SetupDatabase
            For Each member As IPosCommon In _members.Where(Function(m) m.GatewayEnabled)
                member.SetupDatabase()
            Next
        End Sub

        Public Sub ProcessData(ByVal entityId As Integer) Implements ICompositePOS.ProcessData, IPosCommon.ProcessData
            For Each member As IPosCommon In _members.Where(Function(m) m.GatewayEnabled)
                If member.LastPollDate.AddMinutes(member.PollInterval) <= Now Then
                    member.LastPollDate = Now
                    member.ProcessData(entityId)
                End If
            Next
            _lastPollDate = Now
        End Sub

        Public Sub PurgeOldData(ByVal daysBeforeObsolete As Integer) Implements ICompositePOS.PurgeOldData, IPosCommon.PurgeOldData
            For Each member As IPosCommon In _members.Where(Function(m) m.GatewayEnabled)
                member.PurgeOldData(daysBeforeObsolete)
            Next
        End Sub

        Public ReadOnly Property PosName As String Implements IPosCommon.PosName
            Get
                Return String.Join(", ", _members.Select(Function(m) m.PosName))
            End Get
        End Property

        Public ReadOnly Property GatewayEnabled As Boolean Implements IPosCommon.GatewayEnabled
            Get
                Return _members.Any(Function(m) m.GatewayEnabled)
            End Get
        End Property

        Public ReadOnly Property PollInterval As Integer Implements IPosCommon.PollInterval
            Get
                Return If(_members.Count = 0, 0, _members.Min(Function(m) m.PollInterval))
            End Get
        End Property

        Public Property LastPollDate As DateTime Implements IPosCommon.LastPollDate
            Get
                Return _lastPollDate
            End Get
            Set(ByVal value As DateTime)
                _lastPollDate = value
            End Set
        End Property

        Public Event StatusChangedEvent As EventHandler(Of Progress) Implements IPosCommon.StatusChangedEvent
        Public Event ResetTimerPollElapsedEvent As EventHandler Implements IPosCommon.ResetTimerPollElapsedEvent
    End Class

End Namespace
