Namespace CoreFramework
''' <summary>
''' Collection of of NonWaterWindow objects representing time intervals in which no water
''' should occur for a given state machine / controller.
''' </summary>
''' <remarks></remarks>
Public Class NonWaterWindowsACC
    Inherits NonWaterWindows

    ''' <summary>
    ''' Retrieve a specific non-water window item from the collection
    ''' </summary>
    ''' <param name="index">The specific item to retrieve</param>
    ''' <returns>object of type NonWaterWindowACC</returns>
    ''' <remarks>accepts index values which span from 0 to count - 1</remarks>
    Default Public Property item(ByVal index As Integer) As NonWaterWindowACC
        Get
            ' Throws InvalidCastException if the entry at this index is not a NonWaterWindowACC,
            ' such as one stored by other means.
            Return CType(MyBase.InnerList(index), NonWaterWindowACC)
        End Get
        Set(ByVal value As NonWaterWindowACC)
            MyBase.InnerList(index) = value
        End Set
    End Property
    ''' <summary>
    ''' Add a non water window item to the end of the collection
    ''' </summary>
    ''' <param name="value">object of type NonWaterWindowACC to add to the collection</param>
    ''' <remarks></remarks>
    Public Overloads Sub Add(ByRef value As NonWaterWindowACC)
        ' Appends without checking for Nothing or duplicates, so the same window can be added
        ' twice.
        MyBase.InnerList.Add(value)
    End Sub
    ''' <summary>
    ''' Remove a specific non water window item from the list
    ''' </summary>
    ''' <param name="obj">object to remove</param>
    ''' <remarks>This method is implemented by calling the base collection's remove method.</remarks>
    Public Overloads Sub remove(ByRef obj As NonWaterWindowACC)
        ' A saved window is marked and passed to its deleted list, as the base collection does.
        MyBase.remove(obj)
    End Sub
End Class
End Namespace
