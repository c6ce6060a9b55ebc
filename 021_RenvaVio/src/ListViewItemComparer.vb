''' <summary>
''' Assign an instance to ListView.ListViewItemSorter, and set ColumnNumber, SortOrder and
''' ObjectIsDate before the list sorts.
''' </summary>
Class ListViewItemComparer
	Implements IComparer
	''*********************************************************************
	''Class that compares entries in an item in a listview and then sorts
	''listviewitems on the results of the comparison.
	''
	''The comparison is string or date based
	''
	''Just define an instance of this and assign it to a listvie's
	''ListViewItemSorter property
	''
	''Instance variables need to be set to indicate which subitem to use
	''(col number) and the sort order (ascending or descending).
	''
	''*********************************************************************
	Private _exHandler As New L337Toolkit.UnexpectedExceptionHandler("Listviewcomparer")
	''*********************************************************************
	''Public accessor/mutators
	''*********************************************************************
	Private _ColumnNumber As Integer
	Public Property ColumnNumber() As Integer
		Get
			Return _ColumnNumber
		End Get
		Set(ByVal Value As Integer)
			_ColumnNumber = Value
		End Set
	End Property
	Private _SortOrder As System.Windows.Forms.SortOrder
	Public Property SortOrder() As System.Windows.Forms.SortOrder
		Get
			Return _SortOrder
		End Get
		Set(ByVal Value As System.Windows.Forms.SortOrder)
			_SortOrder = Value
		End Set
	End Property
	Private _bObjectIsDate As Boolean
	Public Property ObjectIsDate() As Boolean
		Get
			Return _bObjectIsDate
		End Get
		Set(ByVal Value As Boolean)
			_bObjectIsDate = Value
		End Set
	End Property
	Public Function Compare(ByVal obj1 As Object, ByVal obj2 As Object) As Integer Implements IComparer.Compare
		''*********************************************************************
		''Purpose: Compare routine requred by IComparer
		''Inputs:  2 listviewitems to compare
		''Returns: 1,0, or -1 depending on results of comparison of
		''         subitem text.  If an item doesn't have a desired
		''         subitem, the comparison is actually performed on
		''         empty strings.
		''*********************************************************************

		Try
			Dim Item1 As ListViewItem = CType(obj1, ListViewItem)
			Dim Item2 As ListViewItem = CType(obj2, ListViewItem)

			Dim sTemp1 As String
			' A missing subitem compares as an empty string. For example, ColumnNumber 2 on an
			' item with subitems 0 and 1 gives "".
			If Item1.SubItems.Count <= _ColumnNumber Then
				sTemp1 = ""
			Else
				sTemp1 = Item1.SubItems.Item(_ColumnNumber).Text
			End If

			Dim sTemp2 As String
			If Item2.SubItems.Count <= _ColumnNumber Then
				sTemp2 = ""
			Else
				sTemp2 = Item2.SubItems.Item(_ColumnNumber).Text
			End If

			' When SortOrder is None, neither branch runs and Compare returns 0, so every pair
			' ranks equal.
			If _SortOrder = System.Windows.Forms.SortOrder.Ascending Then
				If ObjectIsDate Then
					' In date mode two dates compare as dates. When either value is not a date
					' the two compare as strings, whichever of them comes first.
					If Not IsDate(sTemp1) Then
						Return String.Compare(sTemp1, sTemp2)
					End If

					Dim dtimeValue1 As Date = CDate(sTemp1)
					If IsDate(sTemp2) Then
						Dim dtimeValue2 As Date = CDate(sTemp2)
						Return Date.Compare(dtimeValue1, dtimeValue2)
					Else
						' String.Compare uses the current culture and is case-sensitive.
						Return String.Compare(sTemp1, sTemp2)
					End If
				Else
					Return String.Compare(sTemp1, sTemp2)
				End If


			ElseIf _SortOrder = System.Windows.Forms.SortOrder.Descending Then
				If ObjectIsDate Then
					If Not IsDate(sTemp1) Then
						Return String.Compare(sTemp2, sTemp1)
					End If
					Dim dtimeValue1 As Date = CDate(sTemp1)
					If IsDate(sTemp2) Then
						Dim dtimeValue2 As Date = CDate(sTemp2)
						' Descending order swaps the arguments rather than negating the
						' result.
						Return Date.Compare(dtimeValue2, dtimeValue1)
					Else
						Return String.Compare(sTemp2, sTemp1)
					End If
				Else
					Return String.Compare(sTemp2, sTemp1)
				End If
			End If

		Catch ex As Exception
			' Any exception, such as an argument that is not a ListViewItem, is handled here
			' and Compare then returns 0.
			_exHandler.HandleException(ex, True)
		End Try
	End Function
End Class
