' Defines a status log category named "Fields" under a parent category, with an ID built from the
' parent's ID.
Namespace StatusLogging
    Public Class TreeFieldsStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' A parent with ID "T12" yields "T12-Fields", the same ID RegenFieldsStatusLogCategory
            ' builds for that parent.
            Me.New(String.Format("{0}-Fields", parentcategory.ID))
            Me.Name = "Fields"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' AddMeToLog is reached only after ID, Name and ParentCategory have been set.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
