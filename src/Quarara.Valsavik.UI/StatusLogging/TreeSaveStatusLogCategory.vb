' Defines a status log category named "Save" under a parent category, with an ID built from the
' parent's ID.
Namespace StatusLogging
    Public Class TreeSaveStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' A parent with ID "T12" yields "T12-Save", which matches the ID
            ' RegenSaveStatusLogCategory builds for that parent.
            Me.New(String.Format("{0}-Save", parentcategory.ID))
            Me.Name = "Save"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' Registration follows the chained constructor, so ID, Name and ParentCategory are
            ' already set.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
