Namespace StatusLogging
    Public Class DataLineStatusLogCategory
        Inherits Core.UI.StatusLogging.StatusLogCategory

#Region " Constructors "
        ''' <summary>
        ''' Takes the ID as given and sets no Name or parent.
        ''' </summary>
        Public Sub New(id As String)
            MyBase.New(id)
        End Sub

        ''' <summary>
        ''' A null parent throws when its ID is read, before any property is set.
        ''' </summary>
        Public Sub New(name As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory)
            ' "Records" under file "F" gives ID "F-Records" and Name "Records".
            Me.New(String.Format("{0}-{1}", parentcategory.ID, name))
            Me.Name = name
            Me.ParentCategory = parentcategory
        End Sub

        Public Sub New(name As String, parentcategory As Core.UI.StatusLogging.StatusLogCategory, log As Core.UI.StatusLogging.StatusLog)
            Me.New(name, parentcategory)
            ' Runs after the chained constructors, so AddMeToLog sees ID, Name and parent already
            ' set.
            Me.AddMeToLog(Me, log)
        End Sub
#End Region

    End Class
End Namespace
