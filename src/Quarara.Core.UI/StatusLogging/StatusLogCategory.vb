' Base for a tree of log categories, each holding log items keyed by name and subcategories keyed
' by ID. Setting ParentCategory links a category into its parent's subcategories, and Status rolls
' results up the tree: a category fails when any of its own items or any descendant category
' fails.
Namespace StatusLogging

    Public MustInherit Class StatusLogCategory

        Private _SubCategories As New Dictionary(Of String, StatusLogCategory)
        Private _ID As String = String.Empty
        Public ReadOnly Property ID As String
            Get
                Return Me._ID
            End Get
        End Property
        Private _Name As String = String.Empty
        Public Overridable Property Name As String
            Get
                Return Me._Name
            End Get
            Set(value As String)
                Me._Name = value
            End Set
        End Property
        Private _LogItems As [Dictionary](Of String, IStatusLogItem) = New [Dictionary](Of String, IStatusLogItem)()
        Public ReadOnly Property LogItems As Dictionary(Of String, IStatusLogItem)
            Get
                Return Me._LogItems
            End Get
        End Property
        Private _ParentCategory As StatusLogCategory = Nothing
        Public Property ParentCategory As StatusLogCategory
            Get
                Return Me._ParentCategory
            End Get
            Set(value As StatusLogCategory)
                Me._ParentCategory = value
                ' Links the child into the new parent at once; assigning the same parent again
                ' throws on the duplicate ID, and a previous parent keeps its entry.
                Me._ParentCategory.AddSubCategory(Me)
            End Set
        End Property
        ''' <summary>
        ''' Any status other than Fail counts as success, and an empty category is Success. Example:
        ''' two successful items and one subcategory holding a failed item give Fail; subcategories
        ''' are visited only when all own items succeed.
        ''' </summary>
        Public ReadOnly Property Status As StatusLogItemStatusType
            Get
                Dim itemsStatus As StatusLogItemStatusType = StatusLogItemStatusType.Success
                For Each item As KeyValuePair(Of String, IStatusLogItem) In Me._LogItems
                    If item.Value.Status = StatusLogItemStatusType.Fail Then
                        itemsStatus = StatusLogItemStatusType.Fail
                        Exit For
                    End If
                Next
                Dim subCategoriesStatus As StatusLogItemStatusType = StatusLogItemStatusType.Success
                If itemsStatus = StatusLogItemStatusType.Success Then
                    For Each subcat As KeyValuePair(Of String, StatusLogCategory) In Me._SubCategories
                        If subcat.Value.Status = StatusLogItemStatusType.Fail Then
                            subCategoriesStatus = StatusLogItemStatusType.Fail
                            Exit For
                        End If
                    Next
                End If
                If itemsStatus = StatusLogItemStatusType.Fail OrElse subCategoriesStatus = StatusLogItemStatusType.Fail Then
                    Return StatusLogItemStatusType.Fail
                Else
                    Return StatusLogItemStatusType.Success
                End If
            End Get
        End Property
        Protected Sub New(id As String)

            Me._ID = id

        End Sub

        Protected Sub AddMeToLog(category As StatusLogCategory, log As StatusLog)

            ' Uses the passed category, not Me, and keys it by its ID, so a duplicate ID throws.
            log.AddLogCategory(category.ID, category)

        End Sub

        Public Overridable Sub AddSubCategory(subcategory As StatusLogCategory)

            Me._SubCategories.Add(subcategory.ID, subcategory)

        End Sub
        Public Overridable Sub AddLogItem(item As IStatusLogItem)

            ' Items are keyed by Name; adding a second item with the same name throws
            ' ArgumentException.
            Me._LogItems.Add(item.Name, item)

        End Sub

    End Class

End Namespace
