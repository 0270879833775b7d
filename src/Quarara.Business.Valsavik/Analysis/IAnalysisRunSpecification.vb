Imports Quarara.Business.Valsavik.Inventory
Imports Quarara.Business.Valsavik.ProjectManagement
Imports Quarara.Business.Validation.Core

Namespace Analysis
    ''' <summary>
    ''' Interface for Analysis Run Specfication
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IAnalysisRunSpecification
        Inherits ComponentModel.INotifyPropertyChanged

#Region "Members"
        ''' <summary>
        ''' The specification's own ID, distinct from the RunID it belongs to.
        ''' </summary>
        ReadOnly Property ID As Guid
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection
        ''' <summary>
        ''' Gives access to the column definitions that FieldNameID can refer to.
        ''' </summary>
        ReadOnly Property ACollection As IAppColumns

        Property MeasurementYear As Int32

        Property RunID As Guid

        ''' <summary>
        ''' Only FieldNameID is writable; FieldName cannot be set directly.
        ''' </summary>
        Property FieldNameID As Guid

        ReadOnly Property FieldName As String

        ''' <summary>
        ''' Despite the ID suffix, this holds a ComparatorType value, not a Guid.
        ''' </summary>
        Property ComparisonTypeID As ComparatorType

        ''' <summary>
        ''' Compared values are kept as one string whatever the comparison type.
        ''' </summary>
        Property ValueSet As String

        ''' <summary>
        ''' Ties the rule to a project period as well as to MeasurementYear.
        ''' </summary>
        Property ProjectPeriodID As Guid

        ReadOnly Property CreatedDate() As DateTime

        ReadOnly Property UpdatedDate() As DateTime

        ReadOnly Property LastUpdateUser() As String

        '''   <summary>
        '''     Has the object been marked for deletion?
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks>
        '''       Once marked for deletion, the object state cannot be
        '''       updated or changed in any way
        '''     </remarks>
        ReadOnly Property IsDeleted() As Boolean

        '''   <summary>
        '''     Determines if the object has been changed from the original state
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks></remarks>
        ReadOnly Property IsDirty() As Boolean

        '''   <summary>
        '''     Determines if the object is a new object
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks></remarks>
        ReadOnly Property IsNew() As Boolean

#End Region

        ''' <summary>
        ''' Evaluates the plot data against the user-defined analysis rule
        ''' </summary>
        ''' <returns>Boolean value denoting whether the tree is in scope</returns>
        Function Evaluate(plot As IPlot) As Boolean

        Sub Reset()

        ''' <summary>
        ''' Sets the original values to the current values
        ''' </summary>
        ''' <remarks></remarks>
        Sub SetOriginals()


    End Interface

End Namespace
