' Holds shared flow-conversion factors, a lookup for images embedded in the running assembly,
' several enumerations whose extra members are alternate names for a few base values, sensor and
' data-object interfaces, and containers for ET and rain readings and per-day flow data. Per-day
' flow readings are FlowPoint values held in an ACCFlowDataPoints list, which is keyed by the
' calendar day of its RetrievalDate. ACCFlowDataPointsByDate indexes those lists by that key, so
' callers can pull the recent days or a whole month. ACCFlowDataPoints.Clone builds its copy by
' reflection: it copies the points first, then public fields and writable public properties. The
' loading state is one shared flag in LoadStatusManager, seen by every caller in the process.
Imports L337Toolkit
Imports System.Reflection
Public Module SharedLib

  Public Const FLOWCONVERSION_MAGIC_FUDGE As Double = 1.0
  Public Const FLOWCONVERSION_MAGIC_FUDGE_INIT As Double = 0.999893121
  ''' <summary>
  ''' Each factor converts by multiplication, from the unit named before TO into the unit named
  ''' after it. For example, 100 times FLOWCONVERSION_LPM_TO_M3H gives 6, and 6 times
  ''' FLOWCONVERSION_M3H_TO_LPM gives back 100.
  ''' </summary>
  Public Const FLOWCONVERSION_M3H_TO_LPM As Double = 16.6666666666667
  Public Const FLOWCONVERSION_M3H_TO_GPM As Double = 4.40286753930247
  Public Const FLOWCONVERSION_M3H_TO_GPH As Double = 264.172052358148
  Public Const FLOWCONVERSION_GPM_TO_LPM As Double = 3.785
  ''' <summary>
  ''' FLOWCONVERSION_GPM_TO_GPH and FLOWCONVERSION_GPH_TO_GPM are 60 and 1/60, so converting one way
  ''' and then back returns the starting value.
  ''' </summary>
  Public Const FLOWCONVERSION_GPM_TO_GPH As Double = 60.0
  Public Const FLOWCONVERSION_GPM_TO_M3H As Double = 0.22712470704
  Public Const FLOWCONVERSION_GPH_TO_LPM As Double = 0.0630901964
  Public Const FLOWCONVERSION_GPH_TO_M3H As Double = 0.003785411784
  Public Const FLOWCONVERSION_GPH_TO_GPM As Double = 0.016666666666666666
  Public Const FLOWCONVERSION_LPM_TO_GPM As Double = 0.2642007926023778
  Public Const FLOWCONVERSION_LPM_TO_GPH As Double = 15.8503231414889
  Public Const FLOWCONVERSION_LPM_TO_M3H As Double = 0.06

  ''' <summary>
  ''' Chooses whether GetImageResource matches names ending in .bmp or in .ico.
  ''' </summary>
  Friend Enum ImageResType_e
    Bitmap
    Icon
  End Enum

  ''' <summary>
  ''' Scans the manifest resource names and returns the first one whose last two dot-separated parts
  ''' equal resourceName plus the extension. The result is a Bitmap or an Icon behind an Object
  ''' type. If no name matches, the loop ends without a Return, so the caller gets Nothing.
  ''' </summary>
  Friend Function GetImageResource(ByVal resourceName As String, ByVal resourceType As ImageResType_e) As Object
    Try
      Dim asm As Assembly = Assembly.GetExecutingAssembly()
      Dim resNames() As String = asm.GetManifestResourceNames
      Dim i As Integer

      For i = 0 To resNames.GetUpperBound(0)
        ' A name such as App.Images.Logo.bmp splits into App, Images, Logo and bmp. Only the last
        ' two parts are compared, so resourceName must be the dot-free part before the extension,
        ' here Logo.
        Dim spRes() As String = Split(resNames(i), ".", -1, CompareMethod.Text)

        If resourceType = ImageResType_e.Bitmap Then
          ' A resource name with no dot yields a one-element array, so the index here becomes -1
          ' and throws. That exception then goes to the Catch below.
          If spRes(spRes.GetUpperBound(0) - 1) & "." & _
            spRes(spRes.GetUpperBound(0)) = resourceName & ".bmp" Then

            ' Owner Bitmap 
            Dim mystream3 As System.IO.Stream = _
            asm.GetManifestResourceStream(resNames(i))
            ' The stream is not closed here, because a Bitmap built from a stream needs that
            ' stream open for the Bitmap's whole lifetime.
            Dim bm3 As New Bitmap(mystream3)
            If Not bm3 Is Nothing Then
              ' Every magenta pixel becomes fully transparent. Icons get no such step and are
              ' returned exactly as loaded.
              bm3.MakeTransparent(Color.Magenta)
              Return bm3
            End If
          End If
        Else
          If spRes(spRes.GetUpperBound(0) - 1) & "." & _
            spRes(spRes.GetUpperBound(0)) = resourceName & ".ico" Then

            ' Owner Bitmap 
            Dim mystream4 As System.IO.Stream = _
            asm.GetManifestResourceStream(resNames(i))
            Dim bm4 As New Icon(mystream4)
            If Not bm4 Is Nothing Then

              Return bm4
            End If
          End If
        End If

      Next
    Catch ex As Exception
      ' Only the message is carried over, so callers always see a plain Exception, without the
      ' original type or stack trace.
      Throw New Exception(ex.Message)

    End Try

  End Function


  ''' <summary>
  ''' The base values are 0, 1, 2 and 4.
  ''' </summary>
  Public Enum IMMSCommandType_e
    None_e = 0
    System_e = 1
    Site_e = 2
    Controller_e = 4
    ' The other parts' spellings of the same values.
    outputx = None_e
    System = System_e
    STSystem = System_e
    Commander = System_e
    Site = Site_e
    Controller = Controller_e
  End Enum

  Public Enum DataStatus_e
    NotLoaded
    Loaded
    [New]
    Modified
    Deleted
    [Error]
    Retrieved
    Loading
    ' The other parts name these states in their own words; each of their spellings is the
    ' state it stands for.  The values stay the eight above.
    None = NotLoaded
    Insyncwithserver = NotLoaded
    LocalZeroUsed = NotLoaded
    Unmodified = Loaded
    Unchanged = Loaded
    InSync = Loaded
    InSynch = Loaded
    Normal = Loaded
    Clean = Loaded
    cClean = Loaded
    OK = Loaded
    DATA_CURRENT = Loaded
    DataStored = Loaded
    Processed = Loaded
    boolValue = Loaded
    NewAndSaved = Loaded
    Synced = Loaded
    Synchronized = Loaded
    ReadFromDB = Loaded
    dsLoadedFromDB = Loaded
    eNeutral = Loaded
    New_e = Loaded
    DirtyOnClient = Loaded
    Added = [New]
    Add = [New]
    added_e = [New]
    eAdded = [New]
    New_Data = [New]
    NewData = [New]
    NewLoad = [New]
    NewRecord = [New]
    NewValue = [New]
    NewItem = [New]
    NewAndNotSaved = [New]
    Inserted = [New]
    dsNeedsInsert = [New]
    ReadyToAdd = [New]
    NotWrittenToDB = [New]
    NewInDB = [New]
    InDB = [New]
    NotInDB = [New]
    SENTTOCONTROLLER = [New]
    Original = [New]
    DirtyOnSite = [New]
    NeedsSave = [New]
    Changed = Modified
    Dirty = Modified
    Modify = Modified
    Modified_e = Modified
    modified_ds = Modified
    changed_e = Modified
    ChangedByUser = Modified
    eModified = Modified
    dsDirty = Modified
    DirtyDB = Modified
    Updated = Modified
    Edited = Modified
    Revised = Modified
    ModifiedNotWrittenToDB = Modified
    UNSAVEDUNSENT = Modified
    LocalNotSent = Modified
    FileSaveNeeded = Modified
    Pending = Modified
    CreatedNeedsDownload = Modified
    Insert = Modified
    OldData = Modified
    PartAvailable = Modified
    SetAndForget = Modified
    FlowDetailsUpdated = Modified
    FromDeviceSelected = Modified
    Delete = Deleted
    deleted_e = Deleted
    eDeleted = Deleted
    Removed = Deleted
    ToRemove = Deleted
    ToBeDeleted = Deleted
    ReadyToDelete = Deleted
    DeletePending = Deleted
    DeleteValue = Deleted
    NeedsToBeDeleted = Deleted
    IsDeleted = Deleted
    DeletedFromSystem = Deleted
    dsMarkedForDeletion = Deleted
    Mark_Transaction_Deletion = Deleted
    ''' <summary>
    ''' UPTODATE and SavedToServer carry the Deleted value, so any test for Deleted matches them as
    ''' well.
    ''' </summary>
    UPTODATE = Deleted
    SavedToServer = Deleted
    cInvalid = [Error]
    DeviceSkipped = [Error]
    Received = Retrieved
    Retrieving = Retrieved
    InSyncNoStartTimes = Loading
  End Enum
  ''' <summary>
  ''' used for all connected controllers in the combo box used to display the active connected controller
  ''' </summary>
  ''' <remarks></remarks>
  Public Class CommanderTreenode
    Inherits TreeNode

    ''' <summary>
    ''' Stays Nothing until IMMSItem is set, because the constructor does not store the item it is
    ''' given.
    ''' </summary>
    Dim miImmsItem As Object 'IIMMSCommander

    ''' <summary>
    ''' DisplayText is read late-bound from whatever object is passed, so an object lacking that
    ''' member fails at run time, not at compile time.
    ''' </summary>
    Public Sub New(ByRef immsCItem As Object)

      Me.Text = immsCItem.DisplayText
    End Sub

    Public Property IMMSItem() As Object
      Get
        Return miImmsItem
      End Get
      Set(ByVal Value As Object)
        miImmsItem = Value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Holds one ET and rain reading. Clone copies it through the public properties and the public
  ''' IsValid and Mode fields.
  ''' </summary>
  Public Class ACCETandRainRetrievalPoint
    Implements ICloneable

    Private mdtLastRetrievalTime As Date
    Private mdtRetrievalTime As Date
    Private mdCumulativeET As Double
    Private msWeeklyETAverage As String
    Private mdCumulativeRainfall As Double
    Private mdLastETAccumulation As Double
    Private mdLastRainAccumulation As Double
    Private mdLast24HourETRate As Double
    Private mbCalculated As Boolean
    Private mqRecentValues As Queue(Of Single)
    Public IsValid As Boolean
    Public Mode As ETMode

    Public Property Last24HourETRate() As Double
      Get
        Return mdLast24HourETRate
      End Get
      Set(ByVal Value As Double)
        mdLast24HourETRate = Value
      End Set
    End Property

    Public Property LastETAccumulation() As Double
      Get
        Return mdLastETAccumulation
      End Get
      Set(ByVal Value As Double)
        mdLastETAccumulation = Value
      End Set
    End Property

    Public Property lastRainAccumulation() As Double
      Get
        Return mdLastRainAccumulation
      End Get
      Set(ByVal Value As Double)
        mdLastRainAccumulation = Value
      End Set
    End Property

    Public Property RetrievalTime() As Date
      Get
        Return mdtRetrievalTime
      End Get
      Set(ByVal Value As Date)
        mdtRetrievalTime = Value
      End Set
    End Property

    Public Property LastRetrievalTime() As Date
      Get
        Return mdtLastRetrievalTime
      End Get
      Set(ByVal Value As Date)
        mdtLastRetrievalTime = Value
      End Set
    End Property

    Public Property WeeklyETAverage() As String
      Get
        Return msWeeklyETAverage
      End Get
      Set(ByVal Value As String)
        msWeeklyETAverage = Value
      End Set
    End Property

    Public Property CumulativeET() As Double
      Get
        Return mdCumulativeET
      End Get
      Set(ByVal Value As Double)
        mdCumulativeET = Value
      End Set
    End Property

    ''' <summary>
    ''' The backing field is a Double, but reads narrow it to Single. A value set as a Double
    ''' therefore comes back rounded to Single precision, and a clone holds that rounded value.
    ''' </summary>
    Public Property CumulativeRainfall() As Single
      Get
        Return CSng(mdCumulativeRainfall)
      End Get
      Set(ByVal Value As Single)
        mdCumulativeRainfall = Value
      End Set
    End Property

    ''' <summary>
    ''' Returns a new point. If an exception reaches the handler and HandleException returns, the
    ''' function ends without a Return and yields Nothing.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Try
        Dim newPoint As New ACCETandRainRetrievalPoint
        newPoint.Mode = Mode
        newPoint.Last24HourETRate = Last24HourETRate
        newPoint.LastETAccumulation = LastETAccumulation
        newPoint.lastRainAccumulation = lastRainAccumulation
        newPoint.RetrievalTime = RetrievalTime
        newPoint.LastRetrievalTime = LastRetrievalTime
        newPoint.WeeklyETAverage = WeeklyETAverage
        newPoint.CumulativeET = CumulativeET
        newPoint.CumulativeRainfall = CumulativeRainfall
        newPoint.IsValid = IsValid
        Return newPoint
      Catch ex As Exception
        Dim ueh As New UnexpectedExceptionHandler("mdlShared")
        ueh.HandleException(ex, True)
      End Try
    End Function
  End Class

  ''' <summary>
  ''' A is 0 and B is 1. NotSet is pinned to 3, so the value 2 has no name.
  ''' </summary>
  Public Enum SensorPort_e
    A
    B
    NotSet = 3
  End Enum


  ''' <summary>
  ''' The general locations take the values 0 to 2 and the ET locations take 3 to 5, in declaration
  ''' order.
  ''' </summary>
  Public Enum SensorLocationType
    'Sensor Location that applies to all sensor types
    Controller
    ADM1
    ADM2
    'Sensor Location that applies to ET sensor types
    ETRain
    ETTemp
    ETWind
  End Enum

  ''' <summary>
  ''' Implementers expose the port both as the settable IsPortA and PortNotSet flags and as
  ''' PortLetter, which can only be read.
  ''' </summary>
  Public Interface IACCSensor
    Property Address() As Integer
    Property SensorLocation() As SensorLocationType
    Property IsPortA() As Boolean
    ReadOnly Property PortLetter() As Char
    Property PortNotSet() As Boolean
  End Interface

  ''' <summary>
  ''' The connection is passed ByRef, so an implementation may replace the caller's connection
  ''' variable.
  ''' </summary>
  Public Interface IDataObject
    Property DataStatus() As DataStatus_e
    Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean
    Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean
    Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) _
          As Boolean
  End Interface

  ''' <summary>
  ''' CommanderTreenode's constructor reads DisplayText by name, so an implementer of this interface
  ''' supplies the node's text.
  ''' </summary>
  Public Interface IIMMSCommander
    ReadOnly Property DisplayText() As String
    ReadOnly Property IMMSType() As IMMSCommandType_e
  End Interface

  ''' <summary>
  ''' Class used to store data used in aCC user controls
  ''' </summary>
  ''' <remarks></remarks>
  Public Class ACCDetailFlowArguments
    ''' <summary>
    ''' Typed as Object, so these can hold Nothing or a value of any type; no code here checks them.
    ''' </summary>
    Public StartDate As Object
    Public EndDate As Object
    ''' <summary>
    ''' Starts at 1. The setter accepts any integer, including zero or negative values.
    ''' </summary>
    Private miNumberOfDays As Integer = 1
    Private miSingleDate As Object
    Private mbOverwriteExistingDays As Boolean = False

    Public Property OverwriteExistingDays() As Boolean
      Get
        Return mbOverwriteExistingDays
      End Get
      Set(ByVal Value As Boolean)
        mbOverwriteExistingDays = Value
      End Set
    End Property

    Public Property NumberOfDays() As Integer
      Get
        Return miNumberOfDays
      End Get

      Set(ByVal Value As Integer)
        miNumberOfDays = Value
      End Set
    End Property

    Public Property SingleDate() As Object
      Get
        Return miSingleDate
      End Get
      Set(ByVal Value As Object)
        miSingleDate = Value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' A value type, so reading a point from a collection yields a copy. Changing that copy alters
  ''' the stored point only if it is assigned back through Item.
  ''' </summary>
  <Serializable()> _
  Public Structure FlowPoint
    Public Flow As Single
    Public MinuteVal As Integer
  End Structure

  <Serializable()> _
   Public Class ACCFlowDataPoints
    Inherits CollectionBase
    Implements IDataObject
    Implements ICloneable
    Private _dataStatus As DataStatus_e
    Private _retrieveDate As Date
    '__controller_ID to save the db status of the daily(weekly----periodic) flows
    Private _controllerID As Integer

    Public Property ID() As Integer
      Get
        Return _controllerID
      End Get
      Set(ByVal value As Integer)
        _controllerID = value
      End Set
    End Property

    ''' <summary>
    ''' An out-of-range index is caught and returns Nothing. For this structure that is a point with
    ''' Flow 0 and MinuteVal 0, which looks the same as a real zero reading.
    ''' </summary>
    Default Public Property Item(ByVal iindex As Integer) As FlowPoint
      Get
        Try
          Return _
              CType(InnerList.Item(iindex), FlowPoint)
        Catch ex As Exception
          Return Nothing
        End Try
      End Get
      Set(ByVal Value As FlowPoint)
        ' Writing at an index outside the list is swallowed, so the assignment has no effect.
        Try
          InnerList.Item(iindex) = Value
        Catch ex As Exception

        End Try
      End Set
    End Property




    ''' <summary>
    ''' Appends with no checks, so duplicate or out-of-order minutes are kept as given.
    ''' </summary>
    Public Sub Add(ByVal fp As FlowPoint)
      InnerList.Add(fp)

    End Sub

    ''' <summary>
    ''' Elements that are not FlowPoint values, including Nothing, are skipped without error.
    ''' </summary>
    Public Sub AddRange(ByVal icol As ICollection)
      Dim oVar As Object

      For Each oVar In icol
        If TypeOf oVar Is FlowPoint Then
          Add(CType(oVar, FlowPoint))

        End If
      Next

    End Sub

    ''' <summary>
    ''' Builds month-day-year with no zero padding and ignores the time of day, so two retrievals on
    ''' the same day share one key. For example, month 3 and day 7 give a key starting 3-7-, and an
    ''' unset date gives 1-1-1.
    ''' </summary>
    Public ReadOnly Property Key() As String
      Get
        Dim dtDate As Date = _retrieveDate
        Dim strRetVal As String
        strRetVal = Month(dtDate) & "-" & Microsoft.VisualBasic.Day(dtDate) & _
           "-" & Microsoft.VisualBasic.Year(dtDate)
        Return strRetVal
      End Get
    End Property


    Public Property RetrievalDate() As Date
      Get
        Return _retrieveDate
      End Get
      Set(ByVal Value As Date)
        _retrieveDate = Value
      End Set
    End Property

    Public Property DataStatus() As DataStatus_e Implements IDataObject.DataStatus
      Get
        Return _dataStatus
      End Get
      Set(ByVal Value As DataStatus_e)
        _dataStatus = Value
      End Set
    End Property

    Public Function RefreshFromDB(ByRef conn As IDbConnection, ByVal getParam As Object) As Boolean Implements IDataObject.RefreshFromDB

    End Function

    Public Function WriteToDB(ByRef Conn As System.Data.IDbConnection) As Boolean Implements IDataObject.WriteToDB

    End Function

    Public Function RefreshFromDB(ByRef conn As IDbConnection) As Boolean Implements IDataObject.RefreshFromDB

    End Function

    ''' <summary>
    ''' Copies the points first, then walks public fields and then public properties. Each member is
    ''' paired with the same member on the new object by its position in the reflection arrays,
    ''' which match because both come from the same runtime type.
    ''' </summary>
    Public Function Clone() As Object Implements System.ICloneable.Clone
      Try
        Dim oNewContainerObject As Object
        ' Uses the runtime type, so a derived class gets an instance of itself. The type therefore
        ' needs a public parameterless constructor.
        oNewContainerObject = Activator.CreateInstance(Me.GetType)
        ' The points sit in the inner list, which neither loop below reaches.
        CType(oNewContainerObject, ACCFlowDataPoints).AddRange(Me.InnerList)

        Dim oCurFldInfo As FieldInfo
        Dim iIdx As Integer = 0

        ' GetFields without binding flags returns only public fields. This class declares only
        ' private ones, so this loop acts only on public fields of a derived type.
        Dim oCurFldsInfo() As FieldInfo = _
                    oNewContainerObject.GetType.GetFields
        For Each oCurFldInfo In Me.GetType.GetFields
          Dim oICloneable As ICloneable

          Dim oCurIntf As Type = _
                oCurFldInfo.FieldType.GetInterface("ICloneable", True)

          ' The test uses the field's declared type. A field whose type implements ICloneable
          ' receives a clone, and any other field receives the same reference or a copy of the
          ' value.
          If oCurIntf IsNot Nothing Then
            oICloneable = DirectCast(oCurFldInfo.GetValue(Me), ICloneable)

            Try
              oCurFldsInfo(iIdx).SetValue(oNewContainerObject, _
                    oICloneable.Clone)
            Catch ex As Exception
              Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
              ueh.HandleException(ex, True)
            End Try
          Else
            Try
              oCurFldsInfo(iIdx).SetValue(oNewContainerObject, _
                    oCurFldInfo.GetValue(Me))
            Catch ex As Exception
              Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
              ueh.HandleException(ex, True)
            End Try
          End If

          Dim oCurIntfEn As Type = _
               oCurFldInfo.FieldType.GetInterface("IEnumerable", True)

          ' For collection fields, elements that are themselves cloneable are then replaced one by
          ' one in the new object's collection.
          If oCurIntfEn IsNot Nothing Then
            Dim oCurObjEn As IEnumerable
            Dim oCurIntfList As Type
            Dim oCurIntfDict As Type
            oCurObjEn = DirectCast(oCurFldInfo.GetValue(Me), IEnumerable)
            oCurIntfList = _
                   oCurFldsInfo(iIdx).FieldType.GetInterface("IList", True)
            oCurIntfDict = _
                   oCurFldsInfo(iIdx).FieldType.GetInterface("IDictionary", True)

            Dim iIdx2 As Integer = 0

            If oCurIntfList IsNot Nothing Then
              Dim oCurObjList As IList = _
                    DirectCast(oCurFldsInfo(iIdx).GetValue( _
                                  oNewContainerObject), IList)

              ' iIdx2 counts every element, cloneable or not, so each clone lands at the same list
              ' position as its source element.
              For Each oVar As Object In oCurObjEn
                oCurIntf = oVar.GetType.GetInterface( _
                                    "ICloneable", True)
                If oCurIntf IsNot Nothing Then
                  Dim oVarIClone As ICloneable = DirectCast(oVar, ICloneable)

                  oCurObjList(iIdx2) = oVarIClone.Clone

                End If
                iIdx2 += 1
              Next

            ElseIf oCurIntfDict IsNot Nothing Then
              Dim oCurObjDict As IDictionary = _
                   DirectCast(oCurFldsInfo(iIdx).GetValue( _
                                  oNewContainerObject), IDictionary)

              iIdx2 = 0

              ' Dictionary entries are cloned under their original keys. The key objects
              ' themselves are reused, not cloned.
              For Each oVar As DictionaryEntry In oCurObjEn
                oCurIntf = oVar.Value.GetType.GetInterface( _
                                    "ICloneable", True)

                If oCurIntf IsNot Nothing Then
                  Dim oVarIClone As ICloneable = _
                      DirectCast(oVar.Value, ICloneable)

                  oCurObjDict(oVar.Key) = oVarIClone.Clone

                End If
                iIdx2 += 1
              Next
            End If

          End If
          iIdx += 1
        Next

        Try
          Dim oCurPropInfo As Reflection.PropertyInfo
          Dim oCurPropsInfo() As Reflection.PropertyInfo
          ' GetProperties here includes members inherited from CollectionBase, such as Count and
          ' Capacity, as well as ID, RetrievalDate, DataStatus and Key.
          oCurPropsInfo = oNewContainerObject.GetType.GetProperties
          iIdx = 0

          For Each oCurPropInfo In Me.GetType.GetProperties
            ' Item is skipped because it needs an index argument, and calling GetValue with no
            ' index would throw.
            If oCurPropInfo.Name <> "Item" Then
              Dim oICloneable As ICloneable

              Dim oCurIntf As Type = _
                    oCurPropInfo.PropertyType.GetInterface("ICloneable", True)

              If oCurIntf IsNot Nothing Then
                oICloneable = DirectCast(oCurPropInfo.GetValue(Me, Nothing), ICloneable)

                ' Read-only properties such as Key and Count are not written. Key is rebuilt on
                ' the new object from its copied RetrievalDate.
                If oCurPropInfo.CanWrite Then
                  Try
                    oCurPropsInfo(iIdx).SetValue(oNewContainerObject, _
                          oICloneable.Clone, Nothing)
                  Catch ex As Exception
                    Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                    ueh.HandleException(ex, True)
                  End Try
                End If
              Else
                If oCurPropInfo.CanWrite Then
                  Try
                    oCurPropsInfo(iIdx).SetValue(oNewContainerObject, _
                         oCurPropInfo.GetValue(Me, Nothing), Nothing)
                  Catch ex As Exception
                    Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
                    ueh.HandleException(ex, True)
                  End Try
                End If
              End If

              ' Key is a String, which is IEnumerable but neither an IList nor an IDictionary, so
              ' it passes this test without entering either branch.
              Dim oCurIntfEn As Type = _
                   oCurPropInfo.PropertyType.GetInterface("IEnumerable", True)

              If oCurIntfEn IsNot Nothing Then
                Dim oCurObjEn As IEnumerable
                Dim oCurIntfList As Type
                Dim oCurIntfDict As Type
                oCurObjEn = DirectCast( _
                      oCurPropInfo.GetValue(Me, Nothing), _
                      IEnumerable)
                oCurIntfList = _
                       oCurPropsInfo(iIdx).PropertyType.GetInterface( _
                                     "IList", True)
                oCurIntfDict = _
                       oCurPropsInfo(iIdx).PropertyType.GetInterface( _
                                     "IDictionary", True)

                Dim iIdx2 As Integer = 0

                If oCurIntfList IsNot Nothing Then
                  Dim oCurObjList As IList = _
                        DirectCast(oCurPropsInfo(iIdx).GetValue( _
                                      oNewContainerObject, Nothing), _
                                      IList)

                  For Each oVar As Object In oCurObjEn
                    oCurIntf = oVar.GetType.GetInterface( _
                                        "ICloneable", True)
                    If oCurIntf IsNot Nothing Then
                      Dim oVarIClone As ICloneable _
                          = DirectCast(oVar, ICloneable)

                      oCurObjList(iIdx2) = oVarIClone.Clone

                    End If
                    iIdx2 += 1
                  Next

                ElseIf oCurIntfDict IsNot Nothing Then
                  Dim oCurObjDict As IDictionary = _
                       DirectCast(oCurPropsInfo(iIdx). _
                            GetValue(oNewContainerObject, Nothing), _
                            IDictionary)

                  iIdx2 = 0

                  For Each oVar As DictionaryEntry In oCurObjEn
                    oCurIntf = oVar.Value.GetType.GetInterface( _
                                        "ICloneable", True)

                    If oCurIntf IsNot Nothing Then
                      Dim oVarIClone As ICloneable = _
                          DirectCast(oVar.Value, ICloneable)

                      oCurObjDict(oVar.Key) = oVarIClone.Clone

                    End If
                    iIdx2 += 1
                  Next
                End If

              End If
            End If
            ' iIdx advances for the skipped Item too, which keeps positions paired between the two
            ' property arrays.
            iIdx += 1
          Next

        Catch ex As Exception
          Dim ueh As New UnexpectedExceptionHandler("IMMSSystem")
          ueh.HandleException(ex, True)
        End Try

        ' Any exception not handled by an inner handler ends in the outer Catch, and the function
        ' then yields Nothing.
        Return oNewContainerObject
      Catch ex As Exception
      End Try
    End Function
  End Class


  ''' <summary>
  ''' Collection of flowpoints by Date 
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
  Public Class ACCFlowDataPointsByDate
    Inherits DictionaryBase
    ''' <summary>
    ''' Entries are keyed by the list's Key, so a second list for the same calendar day replaces the
    ''' first.
    ''' </summary>
    Public Sub Add(ByVal obj As ACCFlowDataPoints)
      If Me.InnerHashtable.ContainsKey(obj.Key) Then
        Me.InnerHashtable(obj.Key) = obj
      Else
        Me.InnerHashtable.Add(obj.Key, obj)
      End If
    End Sub

    Public Function ContainsKey(ByVal key As String) As Boolean
      If Me.InnerHashtable.ContainsKey(key) Then
        Return True
      Else
        Return False
      End If
    End Function

    ''' <summary>
    ''' The cutoff keeps the current time of day. For example, daysBack 7 at noon keeps retrievals
    ''' at or after noon seven days earlier, and one taken at midnight that day is excluded. Results
    ''' come in hashtable order, not date order.
    ''' </summary>
    Public Function GetHistoricalFlowDetails(ByVal daysBack As Integer) As ICollection
      Dim colRet As New ArrayList
      Dim dtDate As Date = Now.AddDays(0 - daysBack)

      For Each de As DictionaryEntry In Me.InnerHashtable
        Dim curObj As ACCFlowDataPoints = CType(de.Value, ACCFlowDataPoints)
        ' The comparison is inclusive, so a RetrievalDate exactly at the cutoff is included. A
        ' negative daysBack puts the cutoff in the future.
        If curObj.RetrievalDate >= dtDate Then
          colRet.Add(de.Value)
        End If
      Next
      Return colRet
    End Function

    ''' <summary>
    ''' returns all flow data for the specified month
    ''' </summary>
    ''' <param name="dtMonth">Date containing a year and month to access (day is ignored)</param>
    ''' <returns>ICollection of ACCFlowDataPoints found for the specified year, month</returns>
    ''' <remarks></remarks>
    Public Function GetFlowDetailsForMonth(ByVal dtMonth As Date) As ICollection
      ' Matches on year and month only; day and time are ignored. The order of results follows the
      ' hashtable, not dates.
      Dim colRet As New ArrayList
      For Each de As DictionaryEntry In Me.InnerHashtable
        Dim curObj As ACCFlowDataPoints = CType(de.Value, ACCFlowDataPoints)
        With curObj.RetrievalDate
          If .Year = dtMonth.Year Then
            If curObj.RetrievalDate.Month = dtMonth.Month Then
              colRet.Add(de.Value)
            End If
          End If
        End With
      Next
      Return colRet

    End Function

  End Class

  ''' <summary>
  ''' Class which holds the status of a potentially time consuming data retrieval operation from 
  ''' the Array Cummulative Controller Device (aCC).
  ''' </summary>
  ''' <remarks></remarks>
  <Serializable()> _
   Public Class LoadStatusManager

    ''' <summary>
    ''' Shared, so there is one flag for the whole process, whatever the number of instances. Being
    ''' shared, it is also not part of serialized data despite the Serializable attribute.
    ''' </summary>
    Private Shared mbIsLoading As Boolean

    Public Shared Property IsLoading() As Boolean
      Get
        Return mbIsLoading
      End Get
      Set(ByVal Value As Boolean)
        mbIsLoading = Value
      End Set
    End Property
  End Class

  ''' <summary>
  ''' Auto is 0, Manual is 1 and AutoETCoast is 2. Each alias below compares equal to its base
  ''' value.
  ''' </summary>
  Public Enum ETMode
    ''' <summary>
    ''' Automatically calculate ET values
    ''' </summary>
    ''' <remarks></remarks>
    Auto
    ''' <summary>
    ''' Manually (user) specified ET rates are incorporated in current ET/Rain totals
    ''' </summary>
    ''' <remarks></remarks>
    Manual
    ''' <summary>
    ''' The last fully known ET Rate is used to calculate
    ''' </summary>
    ''' <remarks>This value is not stored in the database, only in memory on the GCS</remarks>
    AutoETCoast
    ' The other parts' spellings of the same values.
    Calculated = Auto
    Historical = Auto
    Sensor = Auto
    SatControlled = Auto
    NonCoast = Auto
    ManualMode = Manual
    Solar = Manual
    Coast = AutoETCoast
    CoastInterval = AutoETCoast
  End Enum

  ''' <summary>
  ''' Uses the same member names as ETMode but is a separate type, so its values must be qualified
  ''' with the enum name.
  ''' </summary>
  Public Enum CycleSoakMode
    Auto
    Manual
  End Enum


End Module
