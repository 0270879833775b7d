Namespace StatusLogging
    Public Class PlotStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        ''' <summary>
        ''' Keeps the ID as passed; Name and parent are not set.
        ''' </summary>
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        ''' <summary>
        ''' The same plot number under one parent repeats the ID; a null parent throws when its ID
        ''' is read.
        ''' </summary>
        Public Sub New(plotnumber As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' Plot "101" under file "F" gives ID "F-101" and Name "Plot 101".
            Me.New(String.Format("{0}-{1}", parentcategory.ID, plotnumber))
            Me.Name = String.Format("Plot {0}", plotnumber)
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(plotnumber As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(plotnumber, parentcategory)
            ' Called after Me.New, so the log call sees ID, Name and parent set.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
