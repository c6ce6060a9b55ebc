' Buffers log lines in memory and writes them to a text file opened when the logger is
' constructed. The AddLine, AddSeparator and AddLineFeed methods append to one string collection,
' which the Lines property also exposes. WriteToFile copies that collection to the stream, and
' CloseLogger flushes and closes it, so the expected order is construct, add, write, then close.
' Failures in the constructor and in WriteToFile go to the exception handler with True, while the
' add and clear methods pass False.
#Region " Imports "

Imports L337Toolkit
Imports L337Toolkit.Delegates
Imports System.Collections.Specialized
#End Region

Public Class EMULogger
   Public Sub New(ByVal path As String, ByVal logOpt As EMULoggingOptions)
      Try

				' The second StreamWriter argument is True only when logOpt equals Append; any
				' other option overwrites the file. The handler used in the Catch is a field
				' initialized at its declaration, and such initializers run before this body, so
				' it already exists here.
				Me.Logger = New System.IO.StreamWriter(path, CType(logOpt = EMULoggingOptions.Append, Boolean))
			Catch ex As Exception
				m_objUnExHandler.HandleException(ex, True)
      End Try
   End Sub
#Region " Properties "
   Private m_objStreamWriter As System.IO.StreamWriter
   Public Property Logger() As System.IO.StreamWriter
      Get
         Return m_objStreamWriter
      End Get
      Set(ByVal Value As System.IO.StreamWriter)
         m_objStreamWriter = Value
      End Set
   End Property

   Private m_nmCollection As New StringCollection
#End Region


#Region "Add Functions \ Clear Function Etc "

   Public Sub AddLineFeed()
      Try
         ' The entry holds only a carriage return. WriteToFile writes it with WriteLine, so the
         ' file gets the CR followed by the writer's own line terminator.
         m_nmCollection.Add(vbCr)
      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub
   Public Sub AddSeparator()
      Try
         m_nmCollection.Add("- - - - - - - - - - - - - - - - - - - -")
      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub
   Public Sub AddLine(ByVal strLine As String, Optional ByVal blnTimeStamp As Boolean = True)
      Try
         If blnTimeStamp Then
            ' A call such as AddLine("Start") stores "Start @ Time = " followed by the current
            ' long time string for the current culture.
            strLine = strLine & " @ Time = " & Now.ToLongTimeString
         End If
         m_nmCollection.Add(strLine)
      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub
   Public Sub ClearLogger()
      Try
         ' The clear goes through the Lines property, so if Lines was reassigned, the replacement
         ' collection is the one emptied.
         Me.Lines.Clear()
      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub

   Public Sub LoadLast()
      Try

      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub
   Public Sub SaveLogger()
      Try

      Catch ex As Exception
			m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub
   Public Sub CloseLogger()
      Try
         ' Flush runs before Close so buffered lines reach the file. Any exception is swallowed,
         ' so closing never raises.
         If Not Me.Logger Is Nothing Then
            Me.Logger.Flush()
            Me.Logger.Close()
         End If

      Catch ex As Exception
         'Let this one go...
      End Try
   End Sub
#End Region

   Private m_programAllBands As New StartTimeProgramBands
   Public Property AllBands() As StartTimeProgramBands
      Get
         Return Me.m_programAllBands
      End Get
      Set(ByVal Value As StartTimeProgramBands)
         Me.m_programAllBands = Value
      End Set
   End Property

   ''' <summary>
   ''' Lines returns the same collection that the Add methods fill, and assigning it replaces the
   ''' buffer that WriteToFile reads.
   ''' </summary>
   Public Property Lines() As StringCollection
      Get
         Return Me.m_nmCollection
      End Get
      Set(ByVal Value As StringCollection)
         Me.m_nmCollection = Value
      End Set
   End Property


   Public Sub DisplayBands()
      Try

      Catch ex As Exception
         m_objUnExHandler.HandleException(ex, False)
      End Try
   End Sub

#Region "Objects"

   Private m_objUnExHandler As New UnexpectedExceptionHandler("Emulator")
#End Region

   ''' <summary>
   ''' The collection is not cleared after writing, so a second call writes every buffered line
   ''' again. Nothing is flushed here; CloseLogger does the flush.
   ''' </summary>
   Public Sub WriteToFile()
      Try
         Dim strLine As String
         If Me.Lines.Count > 0 Then
            For Each strLine In Me.Lines
               Me.Logger.WriteLine(strLine)
            Next
         End If
      Catch ex As Exception
         m_objUnExHandler.HandleException(ex, True)
      End Try
   End Sub
End Class
