''' <summary>
''' Keeps Windows Forms and strip or control UI sites in two name-keyed dictionaries, in front of
''' the base ApplicationController. GetByName picks a dictionary by an exact Type match, while Add
''' and Remove pick one by the item's exact runtime type name. A derived form or control class
''' therefore has a different name and goes to the base implementation instead. Anything not matched
''' locally is delegated to the base.
''' </summary>
Public Class WinFormsApplicationController
  Inherits ApplicationController
  Implements IWinFormsApplicationController

  Private ControllerForms As New Dictionary(Of String, Form)
  Private ControllerUISites As New Dictionary(Of String, Object)

  Public Sub New(context As IApplicationContext)

    MyBase.New(context)

  End Sub


  ''' <summary>
  ''' This returns Nothing for unknown names, and it only sees items that Add filed under the exact
  ''' Form type name.
  ''' </summary>
  Public Overridable Function GetFormByName(name As String) As Form Implements IWinFormsApplicationController.GetFormByName

    Dim formToReturn As Form = Nothing

    If ControllerForms.ContainsKey(name) Then
      formToReturn = ControllerForms(name)
    End If

    Return formToReturn

  End Function

  ''' <summary>
  ''' Local UI sites are checked first; the base is consulted only when the name is not held here.
  ''' </summary>
  Public Overrides Function GetUISiteByName(name As String) As Object
    Dim uiSiteToReturn As Object = Nothing

    If ControllerUISites.ContainsKey(name) Then
      uiSiteToReturn = ControllerUISites(name)
    Else
      uiSiteToReturn = MyBase.GetUISiteByName(name)
    End If

    Return uiSiteToReturn

  End Function

  Public Overrides Function GetUISiteByName(Of UISiteType)(name As String) As UISiteType

    Dim uiSiteToReturn As UISiteType = Nothing

    If ControllerUISites.ContainsKey(name) Then
      ' The CType throws InvalidCastException when the stored site is not convertible to
      ' UISiteType.
      uiSiteToReturn = CType(ControllerUISites(name), UISiteType)
    Else
      uiSiteToReturn = MyBase.GetUISiteByName(Of UISiteType)(name)
    End If

    Return uiSiteToReturn

  End Function

  Public Overrides Function GetByName(objectType As Type, name As String) As Object
    Dim collectionItemToReturn As Object = Nothing

    ' The cases compare Type objects for equality, so a request for a subclass such as a derived
    ' form falls through to the base.
    Select Case objectType
      Case GetType(Form)
        If Not ControllerForms.ContainsKey(name) Then
          collectionItemToReturn = Nothing
        Else
          collectionItemToReturn = ControllerForms(name)
        End If
      Case GetType(MenuStrip), GetType(StatusStrip), GetType(ToolStrip), GetType(ToolStripMenuItem), GetType(ToolStripStatusLabel), GetType(Control)
        If Not ControllerUISites.ContainsKey(name) Then
          collectionItemToReturn = Nothing
        Else
          collectionItemToReturn = ControllerUISites(name)
        End If
      Case Else
        collectionItemToReturn = MyBase.GetByName(objectType, name)

    End Select
    Return collectionItemToReturn

  End Function

  Public Overrides Function Add(name As String, item As Object) As Object
    Dim collectionItemToReturn As Object = Nothing

    ' Matching is by simple type name, so an item whose class is derived from Form gets Case Else.
    ' Dictionary.Add throws ArgumentException when the name already exists in the chosen
    ' dictionary.
    Select Case item.GetType.Name
      Case GetType(Form).Name
        ControllerForms.Add(name, CType(item, Form))
        collectionItemToReturn = ControllerForms(name)
      Case GetType(MenuStrip).Name, GetType(StatusStrip).Name,
        GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name,
        GetType(ToolStripStatusLabel).Name, GetType(Control).Name

        ControllerUISites.Add(name, item)
        collectionItemToReturn = ControllerUISites(name)
      Case Else
        collectionItemToReturn = MyBase.Add(name, item)

    End Select
    Return collectionItemToReturn

  End Function

  Public Overrides Function Remove(name As String, item As Object) As Boolean

    Dim successfulRemoval As Boolean = False

    ' The item only selects which dictionary to use; removal is by name alone and returns False
    ' when the name is absent.
    Select Case item.GetType.Name
      Case GetType(Form).Name
        successfulRemoval = ControllerForms.Remove(name)
      Case GetType(MenuStrip).Name, GetType(StatusStrip).Name,
        GetType(ToolStrip).Name, GetType(ToolStripMenuItem).Name,
        GetType(ToolStripStatusLabel).Name, GetType(Control).Name
        successfulRemoval = ControllerUISites.Remove(name)
      Case Else
        successfulRemoval = MyBase.Remove(name, item)

    End Select
    Return successfulRemoval

  End Function

End Class
