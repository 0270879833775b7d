' Defines a status log category for one period under a parent category. The period string becomes
' both the display name and part of the ID.
Namespace StatusLogging
    Public Class TreePeriodsStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        Public Sub New(period As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' With period "P2" and parent ID "T12", the ID becomes "T12-P2-Period" and the Name is
            ' just "P2".
            Me.New(String.Format("{0}-{1}-Period", parentcategory.ID, period))
            Me.Name = period
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(period As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(period, parentcategory)
            ' The category is passed to AddMeToLog after the chained constructor has filled in ID,
            ' Name and ParentCategory.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
