Namespace Analysis
    ''' <summary>
    ''' A bindable list of specifications, keyed by specification Guid.
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IAnalysisRunSpecifications
        Inherits ComponentModel.IBindingList

#Region "Members"

        '''   <summary>
        '''     Returns a dirty status
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks>True if any member object is dirty</remarks>
        ReadOnly Property IsDirty() As Boolean

#End Region

#Region "Collection Methods"

        '''   <summary>
        '''     Returns a value denotting whether or not an Id
        '''     entry is present in the collection
        '''   </summary>
        '''   <param name="specificationID" />
        Function Contains(specificationID As Guid) As Boolean

        ''' <summary>
        ''' Looks up a single specification by its Guid; Contains tests for presence first.
        ''' </summary>
        Function ItemByKey(specificationID As Guid) As IAnalysisRunSpecification

        ''' <summary>
        ''' Creates the new specification from a run ID and returns it, instead of accepting a built
        ''' object.
        ''' </summary>
        Function Add(runID As Guid) As IAnalysisRunSpecification

        ''' <summary>
        ''' Removes by ID, not by object reference.
        ''' </summary>
        Sub Remove(specificationID As Guid)

#End Region
    End Interface

End Namespace
