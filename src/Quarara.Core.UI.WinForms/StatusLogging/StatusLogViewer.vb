' Shows a StatusLog as a tree view. Each category becomes a node nested under its chain of parent
' categories, and each log item becomes a child node of its category. Every node's icon index
' comes from its status value. The tree is built once, in the constructor, so later changes to the
' log do not appear.
Imports Quarara.Core.UI.StatusLogging

Namespace StatusLogging
Public Class StatusLogViewer
    Private _Log As StatusLog = Nothing
    Public Sub New(log As StatusLog)

        ' This call is required by the designer.
        InitializeComponent()

        ' Add any initialization after the InitializeComponent() call.
        _Log = log
        LoadTreeView()
    End Sub
    Private Sub LoadTreeView()
        With StatusLogTreeView
            .BeginUpdate()
            ' A parent category must come before its children in this enumeration, because the
            ' ancestor lookup below finds existing nodes by name.
            For Each pair In _Log.StatusLogItems
                Dim categoryNode As TreeNode
                categoryNode = Nothing
                If IsNothing(pair.Value.ParentCategory) Then
                    categoryNode = .Nodes.Add(pair.Value.Name, pair.Value.Name)
                Else
                    ' Stacking the ancestors makes them pop root first: for C under B under A, it
                    ' pops A and then B, walking Nodes("A").Nodes("B").
                    Dim parentCategories As New Stack(Of StatusLogCategory)
                    Dim currentcategory As StatusLogCategory = pair.Value.ParentCategory
                    Dim currentnode As TreeNode = Nothing

                    While Not IsNothing(currentcategory)
                        parentCategories.Push(currentcategory)
                        currentcategory = currentcategory.ParentCategory
                    End While
                    While parentCategories.Count > 0
                        If IsNothing(currentnode) Then
                            currentnode = .Nodes(parentCategories.Pop().Name)
                        Else
                            currentnode = currentnode.Nodes(parentCategories.Pop().Name)
                        End If
                    End While
                    categoryNode = currentnode.Nodes.Add(pair.Value.Name, pair.Value.Name)
                End If

                If pair.Value.LogItems.Count > 0 Then
                    For Each item In pair.Value.LogItems
                        Dim n As TreeNode = categoryNode.Nodes.Add(item.Value.Name, $"{item.Value.Name}-{item.Value.LogText}")
                        ' The status enum's integer value selects the image in the tree's image
                        ' list.
                        n.ImageIndex = CInt(item.Value.Status)
                        n.SelectedImageIndex = CInt(item.Value.Status)
                    Next
                End If
                categoryNode.ImageIndex = CInt(pair.Value.Status)
                categoryNode.SelectedImageIndex = CInt(pair.Value.Status)
            Next
            .EndUpdate()
        End With
    End Sub
End Class
End Namespace
