''' <summary>
''' Interface for measurement records
''' </summary>
<CLSCompliant(False)>
Public Interface IMeasurementRecord

    ''' <summary>
    ''' The event carries no arguments.
    ''' </summary>
    Event DataChanged()

#Region "Properties"

    '''   <summary>
    '''     RecordID as a Guid
    '''   </summary>
    '''   <value>Guid</value>
    '''   <remarks></remarks>
    ReadOnly Property RecordID As Guid

    ''' <summary>
    ''' The outer key is an Int32 period (ChangeMeasurement calls it periodyear), kept in
    ''' ascending order by SortedDictionary. The inner dictionary maps field name to its text
    ''' value. For example, Measurements(year)(fieldName) holds one reading as a string.
    ''' </summary>
    ReadOnly Property Measurements() As SortedDictionary(Of Int32, Dictionary(Of String, String))

    '''   <summary>
    '''     Record type will be specific to the type of record: Plot in this instance
    '''   </summary>
    '''   <value>RecordType as type RecordType</value>
    '''   <remarks></remarks>
    ReadOnly Property RecordType() As MeasurementRecordType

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

    '''   <summary>
    '''     Changes the given measurement with the given value
    '''   </summary>
    '''   <param name="periodyear"></param>
    '''   <param name="fieldname"></param>
    '''   <param name="value"></param>
    Sub ChangeMeasurement(periodyear As Int32, fieldname As String, value As String)

    '''   <summary>
    '''     Returns the specific period measurement
    '''   </summary>
    '''   <param name="period"></param>
    '''   <param name="fieldName"></param>
    '''   <returns>Measurement (string)</returns>
    Function GetMeasurementForPeriod(period As Int32, fieldName As String) As String

    '''   <summary>
    '''     Determines if a specific period has been defined for this measurement record
    '''   </summary>
    '''   <param name="period"></param>
    '''   <returns></returns>
    Function HasMeasurementPeriod(period As Int32) As Boolean

    '''   <summary>
    '''     Determines if a specific field has a measurement in the records
    '''   </summary>
    '''   <param name="fieldName"></param>
    '''   <returns>True/False</returns>
    Function HasMeasurementField(fieldName As String) As Boolean

    '''   <summary>
    '''     Saves the object if it is dirty
    '''   </summary>
    '''   <remarks></remarks>
    Sub Save()

    '''   <summary>
    '''     Sets the IsDeleted flag
    '''   </summary>
    '''   <remarks></remarks>
    Sub Remove()

End Interface
