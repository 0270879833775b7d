' Defines a status log category named "Regen" under a parent category, with an ID built from the
' parent's ID.
Namespace StatusLogging
    Public Class RegenBranchStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' A parent with ID "Plot7" yields "Plot7-RegenBranch". A Nothing parent throws here
            ' because its ID is read first.
            Me.New(String.Format("{0}-RegenBranch", parentcategory.ID))
            Me.Name = "Regen"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' The chained constructor has already set ID, Name and ParentCategory before
            ' AddMeToLog receives this category.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
