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
  ''' <summary>
  ''' The divider goes below the item, as After does.
  ''' </summary>
  Below = After
  ''' <summary>
  ''' The item follows a divider, as Before places it.
  ''' </summary>
  MenuItemAfterDivider = Before
End Enum
