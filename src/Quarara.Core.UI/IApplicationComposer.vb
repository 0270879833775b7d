' Contract for composing parts through a composition container backed by an aggregate catalog.
' Parts can be registered as assemblies, types or catalogs, instances are resolved by type, and a
' module library keyed by string is built.
Imports System.ComponentModel.Composition.Hosting
Imports System.ComponentModel.Composition.Primitives

Public Interface IApplicationComposer
    ReadOnly Property Container As CompositionContainer
    ReadOnly Property Catalog() As AggregateCatalog
    Sub Register(ByVal ParamArray assemblies() As System.Reflection.Assembly)
    Sub Register(ByVal ParamArray types() As Type)
    Sub Register(ParamArray catalogs() As ComposablePartCatalog)

    Sub Compose(ByVal part As ComposablePart)
    Sub Compose(ByVal container As CompositionContainer, ByVal part As ComposablePart)
    Function GetInstance(Of T)(Optional ByVal container As CompositionContainer = Nothing) As T

    Function BuildPluginLibrary() As SortedDictionary(Of String, ApplicationModuleInfo)

End Interface
