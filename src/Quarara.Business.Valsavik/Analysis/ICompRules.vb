Imports Quarara.Business.Valsavik.Inventory

Namespace Analysis
    ''' <summary>
    ''' Business Rule Interface
    ''' </summary>
    ''' <remarks>This interface contains all the rules 
    ''' needed to evaluate the "qualif" user-defined restriction.</remarks>
    Public Interface ICompRules
        ''' <summary>
        ''' Both are read-only, so a rule's field and values are fixed once it exists.
        ''' </summary>
        ReadOnly Property FieldName As String
        ReadOnly Property ValueSet As String

        ''' <summary>
        ''' Determines if the tree is in or out of scope
        ''' </summary>
        ''' <param name="plot">The IPlot object of interesst</param>
        ''' <returns>True if in scope; False and the rule is violated, hence the item should fail analysis and thus qualif</returns>
        '''<remarks>This Object is a collection of methods and properties 
        ''' used to evaluate a "qualif" setting as defiened by the user.</remarks>
        Function Evaluate(plot As IPlot, measurementYear As Integer) As Boolean

    End Interface

End Namespace
