''' <summary>
''' Each function returns command text for one operation; none takes arguments or runs a command.
''' PurgeText covers every object with a given parent key, while DeleteText covers one.
''' </summary>
Public Interface IQueryDefinition

#Region "Properties"

    '''   <summary>
    '''     Provides the SQL command text to create an object of this type
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function CreateText() As String

    '''   <summary>
    '''     Provides the SQL Select command text for this object type
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function RetrieveText() As String

    '''   <summary>
    '''     Provides the command text to update this object type
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function UpdateText() As String

    '''   <summary>
    '''     Provides the command text to delete this object type
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function DeleteText() As String

    '''   <summary>
    '''     Provides the command text to delete this ALL objects of this type with the given parent key
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function PurgeText() As String

    '''   <summary>
    '''     Provides the command text to produce a list of these objects
    '''   </summary>
    '''   <value>String</value>
    '''     <remarks></remarks>
    Function ListText() As String

#End Region

End Interface
