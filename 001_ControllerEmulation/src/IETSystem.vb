' Extends ISystem with ET controller queries by site, source and dependent, plus checks for which
' controller families are present, and a command queue filled through AddCmdToQueue and read back
' through RemoveCmdFromQueue.
Imports System.Collections.ObjectModel
Imports System

Public Interface IETSystem
  Inherits ISystem

  Function GetAllETControllers() As Collection(Of IETController)
  Function GetAllETDependents() As Collection(Of IETController)
  ''' <summary>
  ''' Overload that limits the dependents to one controller ID.
  ''' </summary>
  Function GetAllETDependents(ByVal iCtlrID As Integer) As Collection(Of IETController)
  Function GetAllETSources() As Collection(Of IETController)
  Function GetETSource(ByVal iSourceID As Integer) As IETController
  Function GetSites() As Collection(Of IETSite)
  Function HasSiCiControllers() As Boolean
  Function HasACCControllers() As Boolean
  Sub ClearETSiteETSources()

  ' Command Queue.
  Sub AddCmdToQueue(ByVal cmd As Object)
  Function RemoveCmdFromQueue() As Object
End Interface
