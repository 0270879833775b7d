' Defines a status log category for one regen, identified by reegenid, under a parent category.
Namespace StatusLogging
    Public Class RegenStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(reegenid As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' With reegenid "4" and parent ID "Plot7", the ID becomes "Plot7-4" and the Name
            ' becomes "Regen 4".
            Me.New(String.Format("{0}-{1}", parentcategory.ID, reegenid))
            Me.Name = String.Format("Regen {0}", reegenid)
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(regenid As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(regenid, parentcategory)
            ' This is called last, so the category already has its ID, Name and ParentCategory
            ' when it is passed to AddMeToLog.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
