Imports Quarara.Business.Core

Namespace Analysis

    ''' <summary>
    ''' Interface for AnalysisRuns
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IAnalysisRuns
        Inherits ComponentModel.IBindingList

#Region "Collection Methods"

        ''' <summary>
        ''' Determines if the run is in the collectoon
        ''' </summary>
        ''' <param name="key">Guid</param>
        ''' <returns>True if in the collection; false if not</returns>
        Function ContainsKey(key As Guid) As Boolean

        ''' <summary>
        ''' Finds the run item matching the key
        ''' </summary>
        ''' <param name="key">RunID as type Guid</param>
        ''' <returns>IAnalysisRunListItem</returns>
        Function ItemByKey(key As Guid) As IAnalysisRunListItem

        ''' <summary>
        ''' Deletes the analysis run from the collection
        ''' </summary>
        ''' <param name="key">RunID as type Guid</param>
        Sub RemoveByKey(key As Guid)

        ''' <summary>
        ''' Sets the controller service
        ''' </summary>
        ''' <param name="controller">GoverningLibrary object</param>
        Sub SetController(controller As ILibraryController)

        ''' <summary>
        ''' Adds a run to the collection
        ''' </summary>
        ''' <param name="arun">IAnalysisRun</param>
        Sub AddAnalysisRun(arun As IAnalysisRun)


#End Region

    End Interface
End Namespace
