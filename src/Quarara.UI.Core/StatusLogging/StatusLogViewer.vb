Namespace StatusLogging
Public Class StatusLogViewer

  Private _Log As StatusLog = Nothing

  ''' <summary>
  ''' The tree is filled once here; log must not be Nothing, and later changes to it are not shown.
  ''' </summary>
  Public Sub New(ByVal log As StatusLog)
    ' This call is required by the Windows Form Designer.
    InitializeComponent()

    ' Add any initialization after the InitializeComponent() call.
    _Log = log
    LoadTreeView()
  End Sub
  ''' <summary>Load Status Log items into the Treeview control from _Log parameter.</summary>
  Private Sub LoadTreeView()
    With Me.StatusLogTreeView
      .BeginUpdate()
      'Build the parent category
      For Each statusLogCategory As KeyValuePair(Of String, StatusLogCategory) In Me._Log.StatusLogItems

        Dim categoryNode As TreeNode = Nothing
        If IsNothing(statusLogCategory.Value.ParentCategory) Then
          'This is a top level node so just add it as a child to the treeview
          categoryNode = .Nodes.Add(statusLogCategory.Value.Name, statusLogCategory.Value.Name)
        Else
          Dim parentCategories As New Stack(Of StatusLogCategory)

          'Walk the parent hierarchy and build stack to begin building nodes from the parent category down
          Dim category As StatusLogCategory = statusLogCategory.Value.ParentCategory
          Dim parentCategoryNode As TreeNode = Nothing
          ' Push from nearest parent upward, so the top-level ancestor pops first; for C under B
          ' under A, this pops A, then B.
          Do Until (IsNothing(category))
            parentCategories.Push(category)
            category = category.ParentCategory
          Loop
          'Walk the list of categories and add nodes at each level
          Do While (parentCategories.Count > 0)
            ' Lookup is by name key and needs the ancestor node already added, so a parent
            ' category must come before its children in StatusLogItems; with duplicate names the
            ' first match wins.
            If IsNothing(parentCategoryNode) Then
              parentCategoryNode = .Nodes(parentCategories.Pop.Name)
            Else
              parentCategoryNode = parentCategoryNode.Nodes(parentCategories.Pop.Name)
            End If
          Loop
          'This is a child node so we add it to the previously built or found parent category node
          categoryNode = parentCategoryNode.Nodes.Add(statusLogCategory.Value.Name, statusLogCategory.Value.Name)

        End If
        'Build the child log items
        If statusLogCategory.Value.LogItems.Count > 0 Then
          For Each statusLogItem As KeyValuePair(Of String, IStatusLogItem) In statusLogCategory.Value.LogItems
            Dim itemNode As TreeNode = Nothing
            itemNode = categoryNode.Nodes.Add(statusLogItem.Value.Name, String.Format("{0}-{1}", statusLogItem.Value.Name, statusLogItem.Value.LogText))
            ' Status is used directly as an image index: 0 shows the Invalid image, 1 the Valid
            ' one.
            itemNode.ImageIndex = statusLogItem.Value.Status
            itemNode.SelectedImageIndex = statusLogItem.Value.Status

          Next
        End If
        categoryNode.ImageIndex = statusLogCategory.Value.Status
        categoryNode.SelectedImageIndex = statusLogCategory.Value.Status
      Next

      'Render new data
      .EndUpdate()
    End With
  End Sub

End Class
End Namespace
