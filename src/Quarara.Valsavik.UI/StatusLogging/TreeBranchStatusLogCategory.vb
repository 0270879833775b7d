' Defines a status log category named "Trees" under a parent category, with an ID built from the
' parent's ID.
Namespace StatusLogging
    Public Class TreeBranchStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' A parent with ID "Plot7" yields "Plot7-TreeBranch". A Nothing parent throws when its
            ' ID is read.
            Me.New(String.Format("{0}-TreeBranch", parentcategory.ID))
            Me.Name = "Trees"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' The chained constructor has already assigned ID, Name and ParentCategory before this
            ' call.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
