' Command topic names for project navigator actions, added to those inherited from the core set.
' Each constant's value is spelled exactly like its identifier, so a topic string and its constant
' match character for character.
Namespace Constants

  Public Class CommandTopicNames
    Inherits Core.Constants.CommandTopicNames


    Public Const ShowNewProject As String = "ShowNewProject"

    Public Const ShowAddExistingProject As String = "ShowAddExistingProject"

    Public Const RemoveProject As String = "RemoveProject"

    Public Const RefreshProjectTree As String = "RefreshProjectTree"

    Public Const ExpandAllTreeNodes As String = "ExpandAllTreeNodes"

    Public Const CollapseAllTreeNodes As String = "CollapseAllTreeNodes"

    Public Const ShowModifyExistingProject As String = "ShowModifyExistingProject"


  End Class

End Namespace
