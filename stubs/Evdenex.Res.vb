' Stand-in for the resource libraries (Evdenex.Res, Evdenex.Resources): only the members this program
' calls. The catalog file is read for real; the labdig loader lists resource sets but opens none.

Imports System.ComponentModel
Imports System.Windows.Controls
Imports System.Xml

Namespace Evdenex.Res.FileLocationHelper

  ''' <summary>
  ''' A catalog level: its caption and icon, its sub-catalogs and its frame definitions.
  ''' </summary>
  Public Class Catalog
    Public Property Text As String
    Public Property Icon As String
    Public Property CatalogList As List(Of Catalog)
    Public Property FrameDefinitionList As List(Of FrameDefinition)
  End Class

  ''' <summary>
  ''' A page shown in its own window; each size is NaN when the catalog does not set it.
  ''' </summary>
  Public Class FrameDefinition
    Public Property Title As String
    Public Property Uri As String
    Public Property Icon As String
    Public Property Width As Double
    Public Property Height As Double
    Public Property MinWidth As Double
    Public Property MinHeight As Double
    Public Property MaxWidth As Double
    Public Property MaxHeight As Double
  End Class

  Public NotInheritable Class LoadFiles
    ''' <summary>
    ''' Reads a catalog file: a Catalog root element holding Catalog and FrameDefinition elements,
    ''' with their values in attributes, e.g.
    ''' &lt;Catalog Text="" Icon=""&gt;&lt;FrameDefinition Title="" Uri="" Icon="" Width="400" /&gt;&lt;/Catalog&gt;
    ''' </summary>
    Public Shared Function LoadXML(ByVal fileName As String) As Catalog
      Return ReadCatalog(XDocument.Load(fileName).Root)
    End Function

    Private Shared Function ReadCatalog(ByVal element As XElement) As Catalog
      Return New Catalog With {
        .Text = element.@Text,
        .Icon = element.@Icon,
        .CatalogList = element.<Catalog>.Select(AddressOf ReadCatalog).ToList(),
        .FrameDefinitionList = element.<FrameDefinition>.Select(Function(fd) New FrameDefinition With {
          .Title = fd.@Title, .Uri = fd.@Uri, .Icon = fd.@Icon,
          .Width = ReadSize(fd.@Width), .Height = ReadSize(fd.@Height),
          .MinWidth = ReadSize(fd.@MinWidth), .MinHeight = ReadSize(fd.@MinHeight),
          .MaxWidth = ReadSize(fd.@MaxWidth), .MaxHeight = ReadSize(fd.@MaxHeight)}).ToList()}
    End Function

    Private Shared Function ReadSize(ByVal value As String) As Double
      Return If(value Is Nothing, Double.NaN, XmlConvert.ToDouble(value))
    End Function
  End Class

End Namespace

Namespace Evdenex.Res.LoadLabdig

  ''' <summary>
  ''' Lists resource sets as top nodes of TreeView. Selecting a node raises Loading with the set's
  ''' title; unless a handler cancels it, ResourcesToBeShowing follows.
  ''' </summary>
  Public Class ComboLabdigLoader
    Public Property TreeView As TreeView
    Public Property LabdigShower As LabdigShower
    Public Event ResourcesToBeShowing()
    Public Event Loading(ByVal sender As Object, ByVal tag As Object, ByVal e As CancelEventArgs)

    Public Sub AddRootNode(ByVal title As String, ByVal path As String)
      Dim item As New TreeViewItem With {.Header = title, .Tag = path}
      AddHandler item.Selected, Sub()
                                  Dim e As New CancelEventArgs
                                  RaiseEvent Loading(item, title, e)
                                  If Not e.Cancel Then RaiseEvent ResourcesToBeShowing()
                                End Sub
      TreeView.Items.Add(item)
    End Sub
  End Class

  ''' <summary>
  ''' Shows the chosen resources; it opens none.
  ''' </summary>
  Public Class LabdigShower
    Inherits UserControl
  End Class

End Namespace

Namespace Evdenex.Resources

  Public Class Class1
  End Class

End Namespace
