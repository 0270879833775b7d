''' <summary>
''' A name-based publish/subscribe hub. Topics are registered names, and listeners are topic, object
''' and method-name triples kept on a stack. Raise calls each listener of a registered topic by late
''' binding through CallByName, newest listener first.
''' </summary>
Public Class EventTopics

    Private Class EventTopicHandler
        Public ReadOnly Property ID As String = String.Empty
        Public ReadOnly Property TopicName As String = String.Empty
        Public ReadOnly Property TopicHandlerObject As Object = Nothing
        Public ReadOnly Property TopicHandlerProcedure As String = String.Empty

        Public Sub New(ByVal topicName As String, ByVal handlerobject As Object, ByVal handlerprocedure As String)
            ' The ID joins the topic, the object's ToString text and the procedure: topic "Saved",
            ' object text "Editor" and procedure "OnSaved" give "[Saved]-Editor.OnSaved". Two
            ' distinct objects with the same ToString text count as one listener.
            Me.ID = String.Format("[{0}]-{1}.{2}", topicName, handlerobject.ToString, handlerprocedure)
            Me.TopicName = topicName
            Me.TopicHandlerObject = handlerobject
            Me.TopicHandlerProcedure = handlerprocedure
        End Sub

        Public Overrides Function Equals(obj As Object) As Boolean
            Return Me.GetType.Equals(obj.GetType) AndAlso _
            Not String.IsNullOrEmpty(Me.ID) AndAlso _
            CType(obj, EventTopicHandler).ID.Equals(Me.ID)
        End Function

    End Class

    Private _EventTopics As Dictionary(Of String, String) = New Dictionary(Of String, String)
    Private _Listeners As Stack(Of EventTopicHandler) = New Stack(Of EventTopicHandler)

    Public Sub AddListener(ByVal eventname As String, ByVal handlerobject As Object, ByVal handlername As String)
        If Not _EventTopics.ContainsKey(eventname) Then
            _EventTopics.Add(eventname, eventname)
        End If
        Dim eth As EventTopicHandler = New EventTopicHandler(eventname, handlerobject, handlername)
        ' Stack.Contains uses the overridden Equals, so adding the same triple twice keeps one
        ' entry. The topic was registered above, so Raise reaches it without a call to AddEvent.
        If Not _Listeners.Contains(eth) Then
            _Listeners.Push(eth)
        End If
    End Sub

    Public Sub RemoveListener(ByVal eventname As String, ByVal handlerobject As Object, ByVal handlername As String)
        ' The copy into a new stack reverses the order and pushing it back reverses it again, so
        ' the remaining listeners keep their calling order. The topic stays registered.
        Dim listeners_stack As Stack(Of EventTopicHandler) = New Stack(Of EventTopicHandler)(_Listeners.ToArray())
        _Listeners.Clear()
        Dim eth As EventTopicHandler = New EventTopicHandler(eventname, handlerobject, handlername)
        For Each handler As EventTopicHandler In listeners_stack
            If (Not handler.Equals(eth)) Then
                _Listeners.Push(handler)
            End If
        Next
    End Sub

    Public Sub AddEvent(ByVal eventname As String)
        If Not _EventTopics.ContainsKey(eventname) Then
            _EventTopics.Add(eventname, eventname)
        End If
    End Sub

    Public Sub RemoveEvent(ByVal eventname As String)
        If _EventTopics.ContainsKey(eventname) Then
            _EventTopics.Remove(eventname)
        End If
    End Sub

    Public Sub Raise(ByVal eventname As String, ByVal e As EventArgs)
        If _EventTopics.ContainsKey(eventname) Then
            ' An exception from any handler is rethrown and the later handlers are not called. A
            ' handler that adds or removes a listener during this loop invalidates the stack's
            ' enumerator.
            For Each eth As EventTopicHandler In _Listeners
                If eth.TopicName.Equals(eventname) Then
                    Try
                        If Not (e Is Nothing) Then
                            CallByName(eth.TopicHandlerObject, eth.TopicHandlerProcedure, CallType.Method, e)
                        Else
                            CallByName(eth.TopicHandlerObject, eth.TopicHandlerProcedure, CallType.Method)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next
        End If
    End Sub

    Public Sub Raise(ByVal eventname As String, ByVal ParamArray e() As String)
        If _EventTopics.ContainsKey(eventname) Then
            For Each eth As EventTopicHandler In _Listeners
                If eth.TopicName.Equals(eventname) Then
                    Try
                        If Not (e Is Nothing) Then
                            ' Each string becomes its own argument, matching handlers that take a
                            ' ParamArray of strings. Raise with only a topic passes an empty
                            ' array, so the branch below runs only when Nothing is passed
                            ' explicitly.
                            CallByName(eth.TopicHandlerObject, eth.TopicHandlerProcedure, CallType.Method, e)
                        Else
                            CallByName(eth.TopicHandlerObject, eth.TopicHandlerProcedure, CallType.Method)
                        End If
                    Catch ex As Exception
                        Throw ex
                    End Try
                End If
            Next
        End If
    End Sub

End Class
