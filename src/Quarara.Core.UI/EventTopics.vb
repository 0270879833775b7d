''' <summary>
''' Keeps a registry of named topics and a stack of listeners, each listener being an object plus
''' the name of a method to call on it, and dispatches a raised topic to the matching listeners
''' through late-bound CallByName. AddListener registers the topic as well as the listener, while
''' AddEvent and RemoveEvent change only the topic set. Raise calls nothing unless the topic is
''' registered, so listeners whose topic was removed stay stored but silent until the topic is added
''' again. Dispatch walks the stack top first, so the most recently added listener runs first.
''' </summary>
Public Class EventTopics

    ''' <summary>
    ''' Used as a set of topic names: each key maps to itself, and lookups are case-sensitive.
    ''' </summary>
    Private _EventTopics As Dictionary(Of String, String)
    Private _Listeners As Stack(Of EventTopicHandler)

    Public Sub New()

        _EventTopics = New Dictionary(Of String, String)
        _Listeners = New Stack(Of EventTopicHandler)

    End Sub

    ''' <summary>
    ''' A listener's identity is its ID string, built from topic, the handler object's ToString and
    ''' the method name; topic Saved, an object whose ToString is Shop.Form1 and method OnSaved give
    ''' [Saved]-Shop.Form1.OnSaved.
    ''' </summary>
    Private Class EventTopicHandler

        Private _ID As String = String.Empty
        Public ReadOnly Property ID As String
            Get
                Return _ID
            End Get
        End Property

        Private _TopicName As String = String.Empty
        Public ReadOnly Property TopicName As String
            Get
                Return _TopicName
            End Get
        End Property

        Private _TopicHandlerObject As Object = Nothing
        Public ReadOnly Property TopicHandlerObject As Object
            Get
                Return _TopicHandlerObject
            End Get
        End Property

        Private _TopicHandlerProcedure As String = String.Empty
        Public ReadOnly Property TopicHandlerProcedure As String
            Get
                Return _TopicHandlerProcedure
            End Get
        End Property

        Public Sub New(topicName As String, handlerobject As Object, handlerprocedure As String)

            Me._ID = String.Format("[{0}]-{1}.{2}", topicName, handlerobject.ToString, handlerprocedure)
            Me._TopicName = topicName
            Me._TopicHandlerObject = handlerobject
            Me._TopicHandlerProcedure = handlerprocedure

        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean

            ' Only ID strings are compared, so two different objects with the same ToString text
            ' count as the same listener for a given topic and method.
            If Me.GetType.Equals(obj.GetType) AndAlso Not String.IsNullOrEmpty(Me.ID) Then
                Return (DirectCast(obj, EventTopicHandler).ID.Equals(Me.ID))
            Else
                Return False
            End If

        End Function

    End Class

    Public ReadOnly Property EventTopicCount As Integer
        Get
            Return Me._EventTopics.Count
        End Get
    End Property

    Public ReadOnly Property ListenerCount As Integer
        Get
            Return Me._Listeners.Count
        End Get
    End Property

    Public Sub AddListener(eventname As String, handlerobject As Object, handlername As String)

        If Not Me._EventTopics.ContainsKey(eventname) Then
            Me._EventTopics.Add(eventname, eventname)
        End If

        Dim handler As New EventTopicHandler(eventname, handlerobject, handlername)

        ' Stack.Contains uses the Equals override, so a listener with a matching ID is not pushed
        ' twice.
        If Not Me._Listeners.Contains(handler) Then
            Me._Listeners.Push(handler)
        End If

    End Sub

    Public Sub RemoveListener(eventname As String, handlerobject As Object, handlername As String)

        ' Rebuilds the stack without matching entries and keeps the order: with A, B, C pushed,
        ' ToArray gives C, B, A, the copy's constructor pushes them so A is on top, and re-pushing
        ' A, B, C puts C back on top.
        Dim listeners As Stack(Of EventTopicHandler) = New Stack(Of EventTopicHandler)(Me._Listeners.ToArray)
        Me._Listeners.Clear()
        Dim handler As EventTopicHandler = New EventTopicHandler(eventname, handlerobject, handlername)
        For Each obj In listeners
            If Not obj.Equals(handler) Then
                Me._Listeners.Push(obj)
            End If
        Next

    End Sub

    Public Sub AddEvent(eventname As String)

        If Not Me._EventTopics.ContainsKey(eventname) Then
            Me._EventTopics.Add(eventname, eventname)
        End If

    End Sub

    Public Sub RemoveEvent(eventname As String)

        If Me._EventTopics.ContainsKey(eventname) Then
            Me._EventTopics.Remove(eventname)
        End If

    End Sub

    Public Sub Raise(eventname As String, e As EventArgs)

        ' Each matching listener gets the EventArgs as its single argument, or no argument when e
        ' is Nothing; an exception from a handler propagates out, so listeners lower in the stack
        ' are not called.
        If Me._EventTopics.ContainsKey(eventname) Then
            For Each handler In Me._Listeners
                If handler.TopicName.Equals(eventname) Then
                    Try
                        If e IsNot Nothing Then
                            CallByName(handler.TopicHandlerObject, handler.TopicHandlerProcedure, CallType.Method, e)
                        Else
                            CallByName(handler.TopicHandlerObject, handler.TopicHandlerProcedure, CallType.Method)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next
        End If

    End Sub

    Public Sub Raise(eventname As String, ParamArray e() As String)

        ' The String array is handed to CallByName as its argument list, so each string becomes a
        ' separate argument; called with no strings, e is an empty array and the method gets no
        ' arguments.
        If Me._EventTopics.ContainsKey(eventname) Then
            For Each handler In Me._Listeners
                If handler.TopicName.Equals(eventname) Then
                    Try
                        If e IsNot Nothing Then
                            CallByName(handler.TopicHandlerObject, handler.TopicHandlerProcedure, CallType.Method, e)
                        Else
                            CallByName(handler.TopicHandlerObject, handler.TopicHandlerProcedure, CallType.Method)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next
        End If

    End Sub

End Class
