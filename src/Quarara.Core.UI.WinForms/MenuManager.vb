Imports System.Drawing
Imports System.ComponentModel.Composition

''' <summary>
''' Small helper class for working with menus in general
''' </summary>
''' <remarks></remarks>
Public Class MenuManager
    ''' <summary>
    ''' Nothing is checked here, so every member below assumes a MenuStrip was passed to the
    ''' constructor.
    ''' </summary>
    Private _RootMenuStrip As MenuStrip = Nothing

    Public Sub New(ByVal rootmenustrip As MenuStrip)
        _RootMenuStrip = rootmenustrip
    End Sub

    ''' <summary>
    ''' Checks of a root-level menu item with a particular name already exists
    ''' </summary>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsRootMenuItem(ByVal menuname As String) As Boolean
        ' The collection's string indexer looks the item up by its Name and gives Nothing when no
        ' item matches, which is what makes this test work.
        Dim m As ToolStripItem = _RootMenuStrip.Items(menuname)
        Return Not m Is Nothing
    End Function

    ''' <summary>
    ''' Checks if a particular dropdown-level menu item with a particular name already exists
    ''' </summary>
    ''' <param name="dropdownmenuroot"></param>
    ''' <param name="menuname"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function ContainsDropdownMenuItem(ByVal dropdownmenuroot As ToolStripMenuItem, ByVal menuname As String) As Boolean
        ' Lookup is by Name in this item's own DropDownItems only, so deeper submenus are not
        ' searched.
        Dim m As ToolStripItem = dropdownmenuroot.DropDownItems(menuname)
        Return Not m Is Nothing
    End Function

    ''' <summary>
    ''' Adds a 'top-level' item to a root menuStrip
    ''' </summary>
    ''' <param name="menutoaddname"></param>
    ''' <param name="menutoaddtext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddMainRootMenuItem(ByVal menutoaddname As String, ByVal menutoaddtext As String) As ToolStripMenuItem
        Dim newmenu As ToolStripMenuItem = New ToolStripMenuItem
        newmenu.Name = menutoaddname
        newmenu.Text = menutoaddtext
        _RootMenuStrip.Items.Add(newmenu)
        Return newmenu
    End Function

    ''' <summary>
    ''' Inserts a 'top-level' item to a root menuStrip
    ''' </summary>
    ''' <param name="menutoaddname"></param>
    ''' <param name="menutoaddtext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertMainRootMenuItem(ByVal menutoaddname As String, ByVal menutoaddtext As String, ByVal atposition As Integer) As ToolStripMenuItem
        Dim newmenu As ToolStripMenuItem = New ToolStripMenuItem
        newmenu.Name = menutoaddname
        newmenu.Text = menutoaddtext
        ' Insert throws ArgumentOutOfRangeException unless atposition is from 0 to the current
        ' item count.
        _RootMenuStrip.Items.Insert(atposition, newmenu)
        Return newmenu
    End Function

    ''' <summary>
    ''' Adds a 'first level' item to a 'top-level' menu item
    ''' </summary>
    ''' <param name="dropdownmenuroot"></param>
    ''' <param name="menutoaddname"></param>
    ''' <param name="menutoaddtext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function AddDropdownMenuItem(ByVal dropdownmenuroot As ToolStripMenuItem, ByVal menutoaddname As String, ByVal menutoaddtext As String, ByVal menushortcutkeys As Keys, _
                                        ByVal menuimage As Image, ByVal command As ICommand, Optional ByVal divider As MenuManagerDividerPositionEnum = MenuManagerDividerPositionEnum.None) As ToolStripMenuItem
        Dim newmenu As ToolStripMenuItem = New ToolStripMenuItem
        newmenu.Name = menutoaddname
        newmenu.Text = menutoaddtext
        newmenu.ShortcutKeys = menushortcutkeys
        newmenu.Image = menuimage
        ' Before puts the separator first and After puts it second, so the separator always sits
        ' right next to the new item at the end of the list.
        Select Case divider
            Case MenuManagerDividerPositionEnum.Before
                Dim divider2 As ToolStripSeparator = New ToolStripSeparator
                dropdownmenuroot.DropDownItems.Add(divider2)
                dropdownmenuroot.DropDownItems.Add(newmenu)

            Case MenuManagerDividerPositionEnum.After
                Dim divider2 As ToolStripSeparator = New ToolStripSeparator
                dropdownmenuroot.DropDownItems.Add(newmenu)
                dropdownmenuroot.DropDownItems.Add(divider2)
            Case Else
                dropdownmenuroot.DropDownItems.Add(newmenu)
        End Select

        ' The command is only stored in Tag; whatever handles the click has to read it from there.
        ' Nothing is accepted.
        newmenu.Tag = command
        Return newmenu
    End Function

    ''' <summary>
    ''' Adds a 'first level' item with no shortcut, image or command to a 'top-level' menu item
    ''' </summary>
    Public Function AddDropdownMenuItem(ByVal dropdownmenuroot As ToolStripMenuItem, ByVal menutoaddname As String, ByVal menutoaddtext As String) As ToolStripMenuItem
        Return AddDropdownMenuItem(dropdownmenuroot, menutoaddname, menutoaddtext, Keys.None, Nothing, Nothing)
    End Function

    ''' <summary>
    ''' Inserts a 'first level' item with no shortcut, image or command at the top of a 'top-level'
    ''' menu item
    ''' </summary>
    Public Function InsertDropdownMenuItem(ByVal dropdownmenuroot As ToolStripMenuItem, ByVal menutoaddname As String, ByVal menutoaddtext As String) As ToolStripMenuItem
        Return InsertDropdownMenuItem(dropdownmenuroot, menutoaddname, menutoaddtext, Keys.None, Nothing, Nothing, 0)
    End Function

    ''' <summary>
    ''' Inserts a 'first level' item to a 'top-level' menu item
    ''' </summary>
    ''' <param name="dropdownmenuroot"></param>
    ''' <param name="menutoaddname"></param>
    ''' <param name="menutoaddtext"></param>
    ''' <returns></returns>
    ''' <remarks></remarks>
    Public Function InsertDropdownMenuItem(ByVal dropdownmenuroot As ToolStripMenuItem, ByVal menutoaddname As String, ByVal menutoaddtext As String, ByVal menushortcutkeys As Keys, _
                                        ByVal menuimage As Image, ByVal command As ICommand,ByVal atposition As Integer, Optional ByVal divider As MenuManagerDividerPositionEnum = MenuManagerDividerPositionEnum.None) As ToolStripMenuItem
        Dim newmenu As ToolStripMenuItem = New ToolStripMenuItem
        newmenu.Name = menutoaddname
        newmenu.Text = menutoaddtext
        newmenu.ShortcutKeys = menushortcutkeys
        newmenu.Image = menuimage
        ' Both items go in at the same index, so the one inserted second ends up first. With
        ' atposition 2 and Before, the separator lands at 2 and the item at 3; with After, the
        ' item lands at 2 and the separator at 3.
        Select Case divider
            Case MenuManagerDividerPositionEnum.Before
                Dim divider2 As ToolStripSeparator = New ToolStripSeparator
                dropdownmenuroot.DropDownItems.Insert(atposition, newmenu)
                dropdownmenuroot.DropDownItems.Insert(atposition, divider2)

            Case MenuManagerDividerPositionEnum.After
                Dim divider2 As ToolStripSeparator = New ToolStripSeparator
                dropdownmenuroot.DropDownItems.Insert(atposition, divider2)
                dropdownmenuroot.DropDownItems.Insert(atposition, newmenu)
            Case Else
                dropdownmenuroot.DropDownItems.Insert(atposition, newmenu)
        End Select

        newmenu.Tag = command
        Return newmenu
    End Function


End Class
