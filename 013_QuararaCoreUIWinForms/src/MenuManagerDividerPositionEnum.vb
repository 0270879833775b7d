''' <summary>
''' Enum to add some feel of control over the placement of dividers when adding to the current Menu Host.
''' </summary>
Public Enum MenuManagerDividerPositionEnum
  ''' <summary>
  ''' Tells the menu host where to place a divider.
  ''' </summary>
  None
  Before
  After
End Enum
