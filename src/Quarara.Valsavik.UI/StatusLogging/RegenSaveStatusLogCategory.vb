' Defines a status log category named "Save" under a parent category, with an ID built from the
' parent's ID.
Namespace StatusLogging
    Public Class RegenSaveStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' A parent with ID "R3" yields "R3-Save", which matches the ID
            ' TreeSaveStatusLogCategory builds for that parent.
            Me.New(String.Format("{0}-Save", parentcategory.ID))
            Me.Name = "Save"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' Registration happens after the chained constructor has filled in ID, Name and
            ' ParentCategory.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
