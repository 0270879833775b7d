Imports Quarara.Business.Validation.Core

Namespace Analysis

    ''' <summary>
    ''' Interface describing the properties and methods of an AnalysisRun object
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IAnalysisRun
        Inherits ComponentModel.INotifyPropertyChanged

#Region "Properties"

        ''' <summary>
        ''' Holds the error checks this run currently fails.
        ''' </summary>
        ReadOnly Property BrokenErrorChecks As IBrokenErrorCheckRulesCollection

        ''' <summary>
        ''' Both IDs are read-only through this interface; a run cannot be moved to another project
        ''' this way.
        ''' </summary>
        ReadOnly Property ProjectID As Guid

        ReadOnly Property RunID As Guid

        Property Title As String

        Property Description As String

        ''' <summary>
        ''' A plain year number, matching the Int32 period keys used by measurement records.
        ''' </summary>
        Property MeasurementYear As Integer

        ''' <summary>
        ''' Set to true if this data collection should use Total Height when evaluating tree volumes
        ''' </summary>
        ''' <remarks>
        ''' Set to True to use all volumes calculated from Total Height,
        ''' Set to False to use all volumes calculated from Merchantable Height;
        ''' Otherwise set to Null (default) to allow variable measurement requirements according
        ''' to species and/or size.
        ''' </remarks>
        Property VolumeOption As Int16

        ''' <summary>
        ''' Upper DBH limits for the size classes from seedling to large saw, each typed Int16.
        ''' </summary>
        Property SeedlingMaxDBH As Int16

        Property SaplingMaxDBH As Int16

        Property PoleTimberMaxDBH As Int16

        Property SmallSawMaxDBH As Int16

        Property LargeSawMaxDBH As Int16

        ''' <summary>
        '''  Bitmapped integer that identifies the various report sections the user has requested
        ''' </summary>
        Property ReportOptions As Integer

        Property FootNoteOne As String

        Property FootNoteTwo As String

        ''' <summary>
        ''' Typed Int16 rather than PlotBasisType, so the interface does not restrict the value to
        ''' the enum's members.
        ''' </summary>
        Property PlotSelectionBasis As Int16

        ''' <summary>
        ''' A plain string; this interface does not define its format.
        ''' </summary>
        Property PlotList As String

        ''' <summary>
        ''' Read-only reference; callers cannot replace the list through this interface.
        ''' </summary>
        ReadOnly Property PrintFileList As IList(Of String)

        ''' <summary>
        ''' Specifications hang off the run as a bindable collection.
        ''' </summary>
        ReadOnly Property AnalysisRunSpecificationsList() As IAnalysisRunSpecifications

        ReadOnly Property CreatedDate As DateTime

        ReadOnly Property UpdatedDate As DateTime

        ReadOnly Property LastUpdateUser As String

        '''   <summary>
        '''     Has the object been marked for deletion?
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks>
        '''       Once marked for deletion, the object state cannot be
        '''       updated or changed in any way
        '''     </remarks>
        ReadOnly Property IsDeleted As Boolean

        '''   <summary>
        '''     Determines if the object has been changed from the original state
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks></remarks>
        ReadOnly Property IsDirty As Boolean

        '''   <summary>
        '''     Determines if the object is a new object
        '''   </summary>
        '''   <value>Boolean</value>
        '''     <remarks></remarks>
        ReadOnly Property IsNew As Boolean

#End Region

        ''' <summary>
        '''   Evaluates the analysis run with project tree data
        ''' </summary>
        Sub Evaluate()

        '''   <summary>
        '''     Saves the object if it is dirty
        '''   </summary>
        '''   <remarks></remarks>
        Sub Save()

        '''   <summary>
        '''     Removes the object from the current state
        '''   </summary>
        '''   <remarks>May not be able to restore the object unless it has not
        '''   been saved</remarks>
        Sub Remove()

        ''' <summary>
        ''' Creates a copy of the AnalysisRun object
        ''' </summary>
        ''' <returns>AnalysisRun object copy</returns>
        Function CopyAnalysisRun(parentproject As ProjectManagement.IProject) As IAnalysisRun

    End Interface

    ''' <summary>
    ''' Interface describing Analysis Run Summary Data
    ''' </summary>
    <CLSCompliant(False)>
    Public Interface IAnalysisRunListItem
        ''' <summary>
        ''' A reduced, read-only view of a run for listings; settings and specifications are not
        ''' part of it.
        ''' </summary>
        ReadOnly Property RunID As Guid
        ReadOnly Property ProjectID As Guid
        ReadOnly Property Title As String
        ReadOnly Property Description As String
        ReadOnly Property PrintFileList As IList(Of String)

    End Interface

    ''' <summary>
    ''' Provides an enumeration to describe plot selection basis
    ''' </summary>
    Public Enum PlotBasisType
        ''' <summary>
        ''' Numbering starts at 1, so a default (0) PlotBasisType is not a named member.
        ''' </summary>
        All = 1
        Inclusive = 2
        Exclusive = 3
    End Enum

End Namespace
