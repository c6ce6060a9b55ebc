' Extends ISiteObject with a site ID, its ET controllers and its ET sources.
Imports System.Collections.ObjectModel

Public Interface IETSite : Inherits ISiteObject
  Function GetControllers() As Collection(Of IETController)
  Property SiteID() As Integer
  Property ETSources() As Collection(Of IETController)
End Interface
