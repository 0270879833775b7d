Namespace StatusLogging
    Public Class PlotFieldsStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        ''' <summary>
        ''' Uses the ID as given, without Name or parent.
        ''' </summary>
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        ''' <summary>
        ''' Two built under one parent share one ID; a null parent throws when its ID is read.
        ''' </summary>
        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' Parent "P1" gives "P1-Fields".
            Me.New(String.Format("{0}-Fields", parentcategory.ID))
            Me.Name = "Fields"
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(parentcategory)
            ' Follows Me.New, so AddMeToLog sees ID, Name and parent set.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
