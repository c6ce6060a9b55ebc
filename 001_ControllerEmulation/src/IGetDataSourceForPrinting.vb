' Supplies the list an object offers as its source for printing.
Imports System.Collections

Public Interface IGetDataSourceForPrinting
  Function GetDataSource() As IList
End Interface
