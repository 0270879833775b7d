Imports System.ComponentModel.Composition
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives

''' <summary>
''' MEF composer of the application: every registered assembly, type or catalog joins one aggregate
''' catalog, and one container built over it hands out the exported parts.
''' </summary>
Public Class ApplicationComposer
  Implements IApplicationComposer

  Private ComposerCatalog As New AggregateCatalog
  Private ComposerContainer As CompositionContainer = Nothing

  Public ReadOnly Property Catalog As AggregateCatalog Implements IApplicationComposer.Catalog
    Get
      Return ComposerCatalog
    End Get
  End Property

  ''' <summary>
  ''' Built on first read. Catalogs registered later still show up, because the container watches
  ''' the aggregate catalog.
  ''' </summary>
  Public ReadOnly Property Container As CompositionContainer Implements IApplicationComposer.Container
    Get
      If ComposerContainer Is Nothing Then
        ComposerContainer = New CompositionContainer(ComposerCatalog)
      End If
      Return ComposerContainer
    End Get
  End Property

  Public Sub Register(ParamArray assemblies() As Reflection.Assembly) Implements IApplicationComposer.Register
    For Each moduleAssembly As Reflection.Assembly In assemblies
      ComposerCatalog.Catalogs.Add(New AssemblyCatalog(moduleAssembly))
    Next
  End Sub

  Public Sub Register(ParamArray types() As Type) Implements IApplicationComposer.Register
    ComposerCatalog.Catalogs.Add(New TypeCatalog(types))
  End Sub

  Public Sub Register(ParamArray catalogs() As ComposablePartCatalog) Implements IApplicationComposer.Register
    For Each partCatalog As ComposablePartCatalog In catalogs
      ComposerCatalog.Catalogs.Add(partCatalog)
    Next
  End Sub

  Public Sub Compose(part As ComposablePart) Implements IApplicationComposer.Compose
    Compose(Container, part)
  End Sub

  Public Sub Compose(partContainer As CompositionContainer, part As ComposablePart) Implements IApplicationComposer.Compose
    Dim batch As New CompositionBatch
    batch.AddPart(part)
    partContainer.Compose(batch)
  End Sub

  ''' <summary>
  ''' Without a container the composer's own one is asked. Throws when no single export of T exists.
  ''' </summary>
  Public Function GetInstance(Of T)(Optional partContainer As CompositionContainer = Nothing) As T Implements IApplicationComposer.GetInstance
    If partContainer Is Nothing Then partContainer = Container
    Return partContainer.GetExportedValue(Of T)()
  End Function

  ''' <summary>
  ''' One entry per exported module initializer. Its ID is the full name of the initializer's
  ''' assembly ("Name, Version=1.2.3.4, Culture=..., PublicKeyToken=..."); the key is the ID upper-cased.
  ''' </summary>
  Public Function BuildPluginLibrary() As SortedDictionary(Of String, ApplicationModuleInfo) Implements IApplicationComposer.BuildPluginLibrary
    Dim ml As New SortedDictionary(Of String, ApplicationModuleInfo)
    For Each app_plugin As Lazy(Of IModuleInitializer, IPlugInMetaData) In Container.GetExports(Of IModuleInitializer, IPlugInMetaData)()
      Dim ami As New ApplicationModuleInfo(app_plugin.Value.GetType.Assembly.FullName,
                                           app_plugin.Metadata.ModuleName,
                                           app_plugin.Metadata.Description,
                                           "Plugin")
      ml(ami.ID.ToUpper) = ami
    Next
    Return ml
  End Function

End Class
