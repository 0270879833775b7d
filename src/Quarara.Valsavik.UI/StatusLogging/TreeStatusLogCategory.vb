' Defines a status log category for one tree, identified by a tree number string, under a parent
' category.
Namespace StatusLogging
    Public Class TreeStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(treenumber As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' With treenumber "12" and parent ID "Plot7", the ID becomes "Plot7-12" and the Name
            ' becomes "Tree 12". A Nothing parent throws here.
            Me.New(String.Format("{0}-{1}", parentcategory.ID, treenumber))
            Me.Name = String.Format("Tree {0}", treenumber)
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(treenumber As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(treenumber, parentcategory)
            ' This is called last, so the category's ID, Name and ParentCategory are in place when
            ' AddMeToLog receives it.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
