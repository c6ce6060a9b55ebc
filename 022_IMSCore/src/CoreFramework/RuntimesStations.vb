' A Runtimes subclass whose Add and Item shadow the base members, so its indexer skips the base
' bounds handling and throws on a bad index.
Namespace CoreFramework
  Public Class RuntimesStations : Inherits Runtimes
    Public Sub Add(ByVal rt As RuntimeBase)
      InnerList.Add(rt)
    End Sub
    Default Public Property Item(ByVal iIndex As Integer) As RuntimeBase
      Get
        Dim o As RuntimeBase
        o = CType(InnerList.Item(iIndex), RuntimeBase)
        Return o

      End Get
      Set(ByVal Value As RuntimeBase)
        InnerList.Item(iIndex) = Value
      End Set
    End Property
  End Class
End Namespace
