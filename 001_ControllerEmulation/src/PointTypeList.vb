Imports System.Drawing.Drawing2D
''' <summary>
''' A collection type which holds the <see cref="GraphicsPath"></see>
''' Bezier, close, etc type byte values.
''' </summary>
''' <remarks>This class should be used to store 
''' point types in order to avoid automatic point reduction 
''' within the GraphicsPath object.  Types are defined 
''' in the .NET Framework: <see cref="PathPointType"></see></remarks>
Public Class PointTypeList
	Inherits CollectionBase

	''' <summary>
	''' Converts a PointTypeList to a Byte array.
	''' </summary>
	''' <returns>An array of bytes containing the point types</returns>
	Public Function ToPtTypeArray() As Byte()
		' An empty list returns Nothing, not a zero-length array, so callers building a
		' GraphicsPath from the result must check for Nothing first.
		If Me.InnerList.Count > 0 Then
			Dim b(Me.InnerList.Count - 1) As Byte
			' CopyTo into a Byte array only works while every stored element is a Byte. Add,
			' AddPointTypes, InsertAt and the Item setter all store Byte values.
			Me.InnerList.CopyTo(b, 0)
			Return b
		End If
		Return Nothing

	End Function

	''' <summary>
	''' Adds a point type to the collection.
	''' </summary>
	''' <param name="optType">A <see cref="PathPointType"></see> value as a byte</param>
	Public Sub Add(ByVal optType As Byte)
		Me.InnerList.Add(optType)
	End Sub

	''' <summary>
	''' Adds an array of point types to the collection
	''' </summary>
	''' <param name="optTypes">An array of point type bytes</param>
	Public Sub AddPointTypes(ByVal optTypes() As Byte)
		' Passing Nothing for the array raises a NullReferenceException in the loop. Values are
		' appended in array order.
		For Each pt As Byte In optTypes
			Me.InnerList.Add(pt)
		Next
	End Sub

	''' <summary>
	''' Removes a point from the collection.
	''' </summary>
	''' <param name="optType">The type to remove</param>
	Public Sub RemovePoint(ByRef optType As Byte)
		' This removes the first entry equal to the given value, not the entry at a given
		' position. Since many points share the same type byte, the earliest one of that type is
		' the one removed. The ByRef argument is never changed.
		If Me.InnerList.Contains(optType) Then
			Me.InnerList.Remove(optType)
		End If
	End Sub

	''' <summary>
	''' Gets or sets a point in the collection.
	''' </summary>
	''' <value>The point type as a byte.</value>
	Default Public Property Item(ByVal iIndex As Integer) As Byte
		Get
			' Index -1 reads back as 0, and writing to it is ignored, which matches the not-found
			' result of IndexOf. Any other index outside the list raises
			' ArgumentOutOfRangeException from the inner list.
			If iIndex <> -1 Then
				Return CType(InnerList(iIndex), Byte)
			End If
			Return Nothing
		End Get
		Set(ByVal Value As Byte)
			If iIndex <> -1 Then
				InnerList.Item(iIndex) = Value
			End If
		End Set
	End Property

	''' <summary>
	''' Returns the index of an object in the list.
	''' </summary>
	''' <param name="val">The object to query for</param>
	''' <returns>Long. The first occurence of the object in the list.</returns>
	Public Function IndexOf(ByVal val As Object) As Long
		' Matching uses the boxed value's Equals, so the argument must be a Byte: an Integer 1
		' does not match a stored Byte 1 and gives -1. The result is a Long and needs converting
		' before it is used with Item.
		Return InnerList.IndexOf(val)
	End Function

	''' <summary>
	'''  Inserts a point at the specified index.
	''' </summary>
	''' <param name="index">The index at which to insert the value.</param>
	''' <param name="val">The GraphicsPath type as a byte.</param>
	Public Sub InsertAt(ByVal index As Integer, ByVal val As Byte)
		' An index equal to Count appends to the end; anything larger, or below zero, raises
		' ArgumentOutOfRangeException.
		InnerList.Insert(index, val)
	End Sub
End Class
